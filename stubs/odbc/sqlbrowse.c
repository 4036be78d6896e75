/*
 * A stand-in for odbc32.dll's server browse, for the wizard's server list (basSQLServersList).
 * It exports the ODBC calls that module declares. SQLBrowseConnect on "DRIVER=SQL Server" asks
 * SQL Server Browser (SSRP, UDP) for the servers answering at the address in the environment
 * variable SQLBROWSE_ADDRESS (default 127.0.0.1, this machine; a broadcast address asks a whole
 * network), port SQLBROWSE_PORT (default 1434), and answers in the SQL Server driver's browse
 * format:  SERVER:Server={name1,name2};UID:Login ID=?;PWD:Password=?;*APP:AppName=?;
 * *WSID:WorkStation ID=?   with SQL_NEED_DATA. The wizard's .exe.config maps odbc32.dll here
 * with a <dllmap>. Handles are plain ints (the VB declarations pass them as Integer).
 * Build: gcc -shared -fPIC -o libodbc32stub.so sqlbrowse.c
 */
#include <arpa/inet.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/time.h>
#include <unistd.h>

#define SQL_SUCCESS 0
#define SQL_ERROR (-1)
#define SQL_NEED_DATA 99
#define SQL_NO_DATA_FOUND 100

static int next_handle = 1;

short SQLAllocEnv(int *henv) { *henv = next_handle++; return SQL_SUCCESS; }
short SQLAllocConnect(int henv, int *hdbc) { *hdbc = next_handle++; return SQL_SUCCESS; }
short SQLDisconnect(int hdbc) { return SQL_SUCCESS; }
short SQLFreeConnect(int hdbc) { return SQL_SUCCESS; }
short SQLFreeEnv(int henv) { return SQL_SUCCESS; }
short SQLError(int henv, int hdbc, int hstmt, char *state, int *native, char *msg, short max, short *len)
{
	return SQL_NO_DATA_FOUND;
}

/* Appends the server names of one SSRP reply ("ServerName;X;InstanceName;Y;...;;" per
 * instance) to list, comma-separated; a named instance is listed as SERVER\INSTANCE. */
static void add_servers(char *reply, char *list, size_t size)
{
	char *server = NULL, *key, *value, *save = NULL;
	for (key = strtok_r(reply, ";", &save); key && (value = strtok_r(NULL, ";", &save));
	     key = strtok_r(NULL, ";", &save)) {
		if (!strcasecmp(key, "ServerName"))
			server = value;
		else if (!strcasecmp(key, "InstanceName") && server) {
			char name[300];
			if (strcasecmp(value, "MSSQLSERVER"))
				snprintf(name, sizeof name, "%s\\%s", server, value);
			else
				snprintf(name, sizeof name, "%s", server);
			if (!strstr(list, name) && strlen(list) + strlen(name) + 2 < size) {
				if (*list) strcat(list, ",");
				strcat(list, name);
			}
			server = NULL;
		}
	}
}

/* Asks SSRP at the configured address; waits for replies until none comes for 300 ms. */
static void browse(char *list, size_t size)
{
	const char *address = getenv("SQLBROWSE_ADDRESS"), *port = getenv("SQLBROWSE_PORT");
	struct sockaddr_in to = {0};
	struct timeval wait = {0, 300000};
	unsigned char request = 0x03, reply[65536];
	int on = 1, s = socket(AF_INET, SOCK_DGRAM, 0);
	ssize_t n;

	*list = 0;
	if (s < 0) return;
	to.sin_family = AF_INET;
	to.sin_port = htons(port ? atoi(port) : 1434);
	if (inet_pton(AF_INET, address ? address : "127.0.0.1", &to.sin_addr) != 1) { close(s); return; }
	setsockopt(s, SOL_SOCKET, SO_BROADCAST, &on, sizeof on);
	setsockopt(s, SOL_SOCKET, SO_RCVTIMEO, &wait, sizeof wait);
	if (sendto(s, &request, 1, 0, (struct sockaddr *)&to, sizeof to) == 1)
		while ((n = recv(s, reply, sizeof reply - 1, 0)) > 3) {
			if (reply[0] != 0x05) continue;
			reply[n] = 0;
			add_servers((char *)reply + 3, list, size);
		}
	close(s);
}

short SQLBrowseConnect(int hdbc, char *in, short in_len, char *out, short out_max, short *out_len)
{
	char list[4096], result[5000];
	int len;

	browse(list, sizeof list);
	len = snprintf(result, sizeof result, "SERVER:Server={%s};UID:Login ID=?;PWD:Password=?;"
	               "*APP:AppName=?;*WSID:WorkStation ID=?", list);
	if (out_len) *out_len = (short)len;
	if (out && out_max > 0) {
		int copy = len < out_max - 1 ? len : out_max - 1;
		memcpy(out, result, copy);
		out[copy] = 0;
	}
	return SQL_NEED_DATA;
}
