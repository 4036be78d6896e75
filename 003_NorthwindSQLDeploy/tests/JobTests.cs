/*
 * Runs each job of the web sample as a user does: through HTTP against the served site (NW_URL,
 * default http://127.0.0.1:8080/zsValidate/Backend/) on the SQL Server stand-in.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using NUnit.Framework;

namespace NorthwindSQLDeploy.Tests
{
	/// <summary>
	/// A browser session: its cookies, the page last shown, and postbacks that send back the page's
	/// hidden fields (__VIEWSTATE, __EVENTVALIDATION) with the given fields.
	/// </summary>
	class Browser
	{
		/// <summary>
		/// The default ends in a slash, so relative paths such as "Update/" resolve beneath it
		/// rather than replacing its last segment.
		/// </summary>
		static readonly Uri Root = new Uri(Environment.GetEnvironmentVariable("NW_URL") ?? "http://127.0.0.1:8080/zsValidate/Backend/");
		readonly CookieContainer cookies = new CookieContainer();
		/// <summary>
		/// Url and Page are overwritten by every Send, and Post always posts back to the page last
		/// shown.
		/// </summary>
		public Uri Url;
		public string Page;

		public Browser Get(string url) { return Send(new Uri(Root, url), null); }

		public Browser Post(params string[] fields)
		{
			var form = new Dictionary<string, string>();
			// Only hidden inputs written with attributes in exactly this order (type, name, id,
			// value) are collected; their values are HTML-decoded because the page encodes them.
			foreach (Match m in Regex.Matches(Page, "<input type=\"hidden\" name=\"([^\"]+)\" id=\"[^\"]*\" value=\"([^\"]*)\""))
				form[m.Groups[1].Value] = WebUtility.HtmlDecode(m.Groups[2].Value);
			// fields are name and value pairs; a given field replaces a hidden field of the same
			// name, and an odd count throws.
			for (int i = 0; i < fields.Length; i += 2)
				form[fields[i]] = fields[i + 1];
			var body = new StringBuilder();
			foreach (var f in form)
				body.Append(body.Length > 0 ? "&" : "").Append(Uri.EscapeDataString(f.Key)).Append('=').Append(Uri.EscapeDataString(f.Value));
			return Send(Url, body.ToString());
		}

		/// <summary>On a server page: the first server listed.</summary>
		public string Server { get { return Regex.Matches(Page, "<option[^>]* value=\"([^\"]*)\"")[1].Groups[1].Value; } }

		/// <summary>On a server page: the first server, SQL login (sa) or Windows login, Next.</summary>
		public Browser SignIn(bool windows)
		{
			// For a SQL login the first post sets __EVENTTARGET to loginMethod, as the page's own
			// change event would, and the second post carries the hidden fields that reply
			// returned, plus the credentials.
			string server = Server;
			if (windows)
				return Post("server", server, "loginMethod", "Windows login", "btnNext", "Next >");
			Post("server", server, "loginMethod", "SQL Server login", "__EVENTTARGET", "loginMethod");
			return Post("server", server, "loginMethod", "SQL Server login", "username", "sa", "password", "sa", "btnNext", "Next >");
		}

		/// <summary>The names of the grid's check boxes, only the checked ones when asked.</summary>
		public string[] CheckBoxes(bool checkedOnly)
		{
			var names = new List<string>();
			// Each name is followed by "on", the value a browser sends for a checked box without a
			// value attribute, so the array can be passed straight to Post.
			foreach (Match m in Regex.Matches(Page, "type=\"checkbox\" name=\"([^\"]+)\"( checked)?"))
				if (!checkedOnly || m.Groups[2].Success)
					names.AddRange(new[] { m.Groups[1].Value, "on" });
			return names.ToArray();
		}

		Browser Send(Uri url, string form)
		{
			var request = (HttpWebRequest)WebRequest.Create(url);
			request.CookieContainer = cookies;
			// Five minutes for both the response and the reads, since a job can run several
			// scripts before answering.
			request.Timeout = request.ReadWriteTimeout = 300000;
			if (form != null)
			{
				request.Method = "POST";
				request.ContentType = "application/x-www-form-urlencoded";
				using (var w = new StreamWriter(request.GetRequestStream())) w.Write(form);
			}
			HttpWebResponse response;
			// An error status still yields a page to assert on; a failure with no response at all,
			// such as a refused connection, propagates.
			try { response = (HttpWebResponse)request.GetResponse(); }
			catch (WebException e) when (e.Response != null) { response = (HttpWebResponse)e.Response; }
			using (response)
			using (var r = new StreamReader(response.GetResponseStream()))
			{
				// ResponseUri is the address after any redirect, which is why tests check
				// Url.AbsolutePath to see which page they reached.
				Url = response.ResponseUri;
				Page = r.ReadToEnd();
			}
			return this;
		}
	}

	[TestFixture]
	public class JobTests
	{
		/// <summary>The Update job with the files it proposes, when the database is not up to date.</summary>
		static Browser UpToDate()
		{
			var b = new Browser().Get("Update/").Post("Button1", "Next >").SignIn(false);
			StringAssert.EndsWith("UpdateBackend03.aspx", b.Url.AbsolutePath, b.Page);
			if (b.Page.Contains("Database is up-to-date!"))
				return b;
			// The checked boxes are the files the page proposes, posted with the Update button.
			var fields = new List<string>(b.CheckBoxes(true)) { "btnUpdate", "Update" };
			return b.Post(fields.ToArray());
		}

		/// <summary>The page shown in b, in a browser whose session has expired.</summary>
		static Browser Expired(Browser b)
		{
			// The new browser has an empty cookie jar, so the post carries the page's view state
			// but no session cookie.
			return new Browser { Url = b.Url, Page = b.Page };
		}

		static void DropIfPresent()
		{
			var b = new Browser().Get("Drop/").SignIn(false);
			// Only a sign-in that reaches DropBackend01.aspx has a database to drop; otherwise
			// nothing is posted.
			if (b.Url.AbsolutePath.EndsWith("DropBackend01.aspx"))
				b.Post("Button1", "Drop");
		}

		[Test]
		public void Check()
		{
			// Each test first brings the database up to date itself, so the tests do not depend on
			// their order.
			UpToDate();
			var b = new Browser().Get("Check/");
			b.Post("server", b.Server, "loginMethod", "Windows login", "btnTestConnection", "Test Connection");
			StringAssert.Contains("Connection Valid", b.Page);
			b.SignIn(true);
			StringAssert.EndsWith("CheckBackend01.aspx", b.Url.AbsolutePath, b.Page);
			StringAssert.Contains("Database version is the latest", b.Page);
		}

		[Test]
		public void Update()
		{
			DropIfPresent();
			var b = new Browser().Get("Update/").Post("Button1", "Next >").SignIn(false);
			// Posting Update with no boxes checked must be refused; then every box, checked or
			// not, is sent, which runs all six scripts on the freshly dropped database.
			StringAssert.Contains("No files selected", b.Post("btnUpdate", "Update").Page);
			var fields = new List<string>(b.CheckBoxes(false)) { "btnUpdate", "Update" };
			StringAssert.Contains("Ran <b>6</b> file(s)", b.Post(fields.ToArray()).Page);
			StringAssert.Contains("Database is up-to-date!", UpToDate().Page);
		}

		[Test]
		public void Reconcile()
		{
			UpToDate();
			var b = new Browser().Get("Reconcile/").Post("btnNext", "Next >").SignIn(false).Post("Button1", "Reconcile");
			StringAssert.Contains("The Database is identical to the scripts", b.Page);
		}

		[Test]
		public void Reset()
		{
			UpToDate();
			var b = new Browser().Get("Reset/");
			b.Post("server", b.Server, "loginMethod", "Windows login", "btnTestConnection", "Test Connection");
			StringAssert.Contains("pass.gif", b.Page);
			StringAssert.DoesNotContain("fail.gif", b.Page);
			b = new Browser().Get("Reset/").SignIn(false);
			StringAssert.Contains("DELETE FROM", b.Page);
			// The expired copy is sent back to the server page, while the original session can
			// still reset.
			StringAssert.EndsWith("ResetBackend02.aspx", Expired(b).Post("Button1", "Reset").Url.AbsolutePath, "An expired session goes back to the server page");
			StringAssert.Contains("was resetted Successfully", b.Post("Button1", "Reset").Page);
		}

		[Test]
		public void Drop()
		{
			UpToDate();
			var b = new Browser().Get("Drop/").SignIn(false);
			StringAssert.Contains("DROP DATABASE", b.Page);
			StringAssert.EndsWith("DropBackend02.aspx", Expired(b).Post("Button1", "Drop").Url.AbsolutePath, "An expired session goes back to the server page");
			StringAssert.Contains("was dropped Successfully", b.Post("Button1", "Drop").Page);
			StringAssert.Contains("does not exist on server", new Browser().Get("Check/").SignIn(false).Page);
		}

		[Test]
		public void ViewSQLFile()
		{
			StringAssert.Contains("CREATE DATABASE", new Browser().Get("Update/ViewSQLFile.aspx?FilePath=../DatabaseSQLScripts/ver0001.sql").Page);
			// A path climbing out of the scripts folder is refused rather than shown.
			StringAssert.Contains("File is not in the scripts folder", new Browser().Get("Update/ViewSQLFile.aspx?FilePath=../../../web.config").Page);
		}
	}
}
