/*
 * Tests the database upgrader, SQL script and project settings classes against a local SQL Server
 * reached with Windows authentication. Most database tests follow one order:
 * CreateSSWSQLDEPLOYNorthWindSample runs every script in the samples folder against master, the
 * test queries the result over its own connection, and DropSSWSQLDEPLOYNorthWindSample runs a drop
 * script so the next test starts without the database. Upgrade progress arrives through the
 * upgrader's events and is written to the console, with the lastRanScript field shared between
 * status events. The Reflection class lets tests call non-public members and passes on the
 * exception thrown inside the called member.
 */
using System;
using System.IO;
using System.Diagnostics;
using System.Collections;
using System.Reflection;
using CYVETO.SQLDeploy.Business;
using NUnit.Framework;
using System.Data;
using System.Data.SqlClient;


namespace CYVETO.SQLDeploy.UnitTests
{

	[TestFixture] 
	public class DatabaseUpgraderTests 
	{
		

		/// <summary>
		/// Holds the name of the file named by the last status event, so the status handler prints
		/// a header once per file; starting empty makes the first named file always print one.
		/// </summary>
		private string lastRanScript = "";

		public DatabaseUpgraderTests()
		{
		}

		[Test()]
		public void SetValueInQueryStringTest()
		{
			// The space before the semicolon checks that the whole old value up to the semicolon
			// is replaced: "JOEY " becomes "TUNA", giving "Data Source=TUNA;".
			string originalQueryString = "Data Source=JOEY ;User ID=sa;";
			string expectedQueryString = "Data Source=TUNA;User ID=sa;";

			DatabaseUpgrader target =  new DatabaseUpgrader();
			
			object[] args = new object[]{originalQueryString, "Data Source", "TUNA"};
			// SetValueInQueryString is not public, so it is reached through the Reflection helper
			// with DatabaseUpgrader given as the type to search.
			string actualQueryString = (string) Reflection.InvokeMethod("SetValueInQueryString", target, args, typeof(DatabaseUpgrader));

			Assert.AreEqual(expectedQueryString, actualQueryString, "The value was not set properly in the query string");
			
			// A key that is not in the string is expected to be appended as "key=value;" after the
			// original text, e.g. "...User ID=sa;Data SourceZZ=TUNA;".
			args = new object[]{originalQueryString, "Data SourceZZ", "TUNA"};
			actualQueryString = (string) Reflection.InvokeMethod("SetValueInQueryString", target, args, typeof(DatabaseUpgrader));

			Assert.AreEqual(originalQueryString+"Data SourceZZ=TUNA;", actualQueryString, "The query string was modified when it wasn't meant to");
		}

		[Test()]
		public void CreateDBObjectsTest()
		{
			CreateSSWSQLDEPLOYNorthWindSample();

			// Pooling is off so that Close really ends the session; a pooled connection would keep
			// a session open in the database and DROP DATABASE would be refused.
			string connString = "Pooling=False;Integrated Security=SSPI;Persist Security Info=False;Data Source=(local);Initial Catalog=SSWSQLDeployNorthwindSample;";
			
			SqlConnection conn = new SqlConnection(connString);
			try
			{
				conn.Open();
			}
			catch (SqlException sqlEx)
			{
				// The sample is dropped before Assert.Fail throws, so a failed open does not leave
				// the database behind for later runs.
				conn.Close();
				DropSSWSQLDEPLOYNorthWindSample();
				Assert.Fail(sqlEx.Message);
			}

			// ArrayList.Contains compares with string Equals, so each name must match exactly,
			// including letter case and spaces.
			string[] correctStoredProcs = new String[]{"Ten Most Expensive Products",
														  "Employee Sales by Country",
														  "Sales by Year",
														  "CustOrdersDetail",
														  "CustOrdersOrders",
														  "CustOrderHist",
														  "SalesByCategory"
													  };
			ArrayList correctStoredProcsList = new ArrayList(correctStoredProcs);

			
			// INFORMATION_SCHEMA.tables lists views as well as tables, which is why view names sit
			// in this list alongside the version table and the two system names the query also
			// returns.
			string[] correctTables = new String[]{"_zsDataVersion",
														"Alphabetical list of products",
														"Browse",
														"Categories",
														"Category Sales for 1997",
														"Country",
														"Current Product List",
														"Customer and Suppliers by City",
														"CustomerCustomerDemo",
														"CustomerDemographics",
														"Customers",
														"Employees",
														"EmployeeTerritories",
														"Invoices",
														"Order Details",
														"Order Details Extended",
														"Order Subtotals",
														"Orders",
														"Orders Qry",
														"Product Sales for 1997",
														"Products",
														"Products Above Average Price",
														"Products by Category",
														"Quarterly Orders",
														"Region",
														"Sales by Category",
														"Sales Totals by Amount",
														"Shippers",
														"Summary of Sales by Quarter",
														"Summary of Sales by Year",
														"Suppliers",
														"sysconstraints",
														"syssegments",
														"Territories"
												  };
			ArrayList correctTablesList = new ArrayList(correctTables);
	
			try
			{
				SqlCommand checkCommand = new SqlCommand("select SPECIFIC_NAME from INFORMATION_SCHEMA.routines",conn);
			
				SqlDataReader reader = checkCommand.ExecuteReader();

				int count = 0;

				// Every returned name must be in the expected list; the count check after the loop
				// then catches names missing from the database, e.g. 6 returned against 7 expected
				// fails.
				while (reader.Read())
				{
                    Console.WriteLine("Testing for Stored Proc : " + reader.GetValue(0).ToString());
					Assert.IsTrue(correctStoredProcsList.Contains(reader.GetValue(0).ToString()), "Stored Proc '" +reader.GetValue(0).ToString() + "' was not created in database");
					count++;
				}

				if (count != correctStoredProcsList.Count)
				{
					Assert.Fail("Incorrect Number of stored procs" + count + " " + correctStoredProcsList.Count);
				}

				reader.Close();

				checkCommand = new SqlCommand("select TABLE_NAME from INFORMATION_SCHEMA.tables",conn);

				reader = checkCommand.ExecuteReader();
				count = 0;

				while (reader.Read())
				{
					Console.WriteLine("Testing for table : " + reader.GetValue(0).ToString());
					Assert.IsTrue(correctTablesList.Contains(reader.GetValue(0).ToString()), "Table '" + reader.GetValue(0).ToString() + "' was not created in database");
					count++;
				}

				if (count != correctTablesList.Count)
				{
					Assert.Fail("Incorrect Number of tables");
				}

				reader.Close();
			}
			catch (Exception ex)
			{
				Assert.Fail("Database Structure is incorrect. The general error is " + ex.Message);
			}
			finally
			{
				conn.Close();
				DropSSWSQLDEPLOYNorthWindSample();
			}
		}

		[Test()]
		public void CreateDatabaseTest()
		{
			CreateSSWSQLDEPLOYNorthWindSample();

			string connString = "Pooling=False;Integrated Security=SSPI;Persist Security Info=False;Data Source=(local);Initial Catalog=master;";
			
			SqlConnection conn = new SqlConnection(connString);
			try
			{
				conn.Open();
			}
			catch (SqlException sqlEx)
			{
				conn.Close();
				DropSSWSQLDEPLOYNorthWindSample();
				Assert.Fail(sqlEx.Message);
			}

			SqlCommand checkCommand = new SqlCommand("select name from sysdatabases where name='SSWSQLDeployNorthwindSample'",conn);

			string foundName = "";

			try
			{
				// ExecuteScalar returns null when no row matches; the ToString call then throws,
				// the empty catch swallows it and foundName stays "", so the assertion below reports
				// the missing database.
				foundName = checkCommand.ExecuteScalar().ToString();
			}
			catch
			{}
			finally
			{
				conn.Close();
			}

            Console.WriteLine("Dropping Database...");
			DropSSWSQLDEPLOYNorthWindSample();

			// Both sides are lowercased so the check does not depend on the letter case the
			// creation script used; checked after the drop, so a failure leaves no database.
			Assert.AreEqual("SSWSQLDeployNorthwindSample".ToLower(), foundName.ToLower(), "Database was not created correctly");
		}


		[Test()]
		public void GetDatabaseNameTest()
		{
			// The first numbered script in the samples folder is expected to name the sample
			// database, compared in lower case.
			SQLFile sqlFile = new SQLFile( new FileInfo(AppDomain.CurrentDomain.BaseDirectory+"./Samples/DatabaseSQLScripts/ver0001.sql") );

			Assert.AreEqual("sswsqldeploynorthwindsample",sqlFile.GetDatabaseName().ToLower(), "The database name was not retrieved properly");
		}


		[Test()]
		public void zsDataVersionTableCreateAndExistTest()
		{
			CreateSSWSQLDEPLOYNorthWindSample();

			DatabaseUpgrader du = new DatabaseUpgrader();

			Settings settings = new Settings();

			// The catalog name differs in case from the created database, so this connects only
			// when the server's collation is case-insensitive.
			settings.Connection = "Pooling=False;Integrated Security=SSPI;Persist Security Info=False;Data Source=(local);Initial Catalog=SSWSQLDEPLOYNorthWindSample;"; 

			du.zsDataVersionTableCreate(settings);

			// The result is kept and asserted after the drop, so the database is removed even when
			// the check fails.
			bool exists = du.zsDataVersionTableExists(settings);

			DropSSWSQLDEPLOYNorthWindSample();

			Assert.IsTrue(exists, "zsDataVersion Table Does not exist");

		}

		[Test()]
		public void CheckUseOfSqlClient()
		{
			Settings settings = new Settings();

			// Runs the drop script against master with the version table update off, and passes
			// only if the upgrader raises no error event.
			settings.Connection = "Pooling=false;Integrated Security=SSPI;Persist Security Info=False;Data Source=(local);Initial Catalog=master;";
			settings.Mode = UserModeEnum.SingleFileMode;
			settings.ShouldUpdateVersionTable = false;

			DatabaseUpgrader du = new DatabaseUpgrader();

			SQLFileCollection sqlFileCollection = new SQLFileCollection();

			sqlFileCollection.Add( new SQLFile( new FileInfo(AppDomain.CurrentDomain.BaseDirectory+"./Samples/DropSampleDatabase.sql")) );
			du.UpgradeDatabaseError += new DatabaseUpgrader.UpgradeDatabaseErrorEventHandler(du_CheckUseOfSqlClient_UpgradeDatabaseError);
			du.UpgradeDatabase(sqlFileCollection, settings, "", true);
		
		}

		/// <summary>
		/// Any error event fails the test, whatever the error was.
		/// </summary>
		private void du_CheckUseOfSqlClient_UpgradeDatabaseError(object sender, UpgradeDatabaseErrorArgs e)
		{
			Assert.Fail("SQL Deploy is not using SQL Client, please contact your adminstrator");	
		}
		
		[Test()]
		public void CreateXMLFileTest()
		{
			try
			{
				Settings settings = new Settings();
				// The relative path puts the project file in the current working directory; it is
				// deleted straight away, and any exception becomes the failure message.
				settings.CreateXMLFile(new FileInfo("test.sdproj"));
				new FileInfo("test.sdproj").Delete();
			}
			catch (Exception ex)
			{
				Assert.Fail(ex.Message);
			}
		}
		[Test()]
		public void CreateValidXMLFileTest()
		{
			Settings settings = new Settings();
		
			// The file is created outside the try, so an exception from creation fails the test
			// directly instead of through the catches below.
			settings.CreateXMLFile(new FileInfo("test.sdproj"));
		
			try
			{
				settings.IsXMLFileValid();
			}
			catch (XMLFileVersionException fileVersionEx)
			{
				Assert.Fail("File Version Error : " + fileVersionEx.Message );
			}
			catch (Exception ex)
			{
				Assert.Fail("File creation and validity failed :" + ex.Message);
			}
			finally
			{
				// Runs on success and failure; File.Delete does nothing when the file is absent.
				File.Delete("test.sdproj");
			}
		}



		/// <summary>
		/// Starts the named executable from the base directory with server, database and security
		/// switches, blocks until it exits, then returns the whole text of tempScript.sql read from
		/// the base directory.
		/// </summary>
		private string GetScriptDatabase(string server, string database, string security)
		{
			ProcessStartInfo startInfo = new ProcessStartInfo();
      
			startInfo.FileName = AppDomain.CurrentDomain.BaseDirectory +"/scptxfr.exe";
			// The security text is appended as given, after the output file switch.
			startInfo.Arguments = " /s " + server + " /d " + database + " /H /f tempScript.sql " + security ; 
			startInfo.CreateNoWindow		= true; 
			startInfo.WindowStyle		= ProcessWindowStyle.Hidden;
			startInfo.UseShellExecute = true;

			Process p = Process.Start(startInfo);
			p.WaitForExit();
			


			StreamReader sr = new StreamReader(AppDomain.CurrentDomain.BaseDirectory + "/tempScript.sql");

			string script = sr.ReadToEnd();
			sr.Close();

			return script;
		}

        /// <summary>
        /// Runs only DropSampleDatabase.sql against master, with the console handlers attached so
        /// errors are printed rather than thrown.
        /// </summary>
        private void DropSSWSQLDEPLOYNorthWindSample()
        {
            Settings settings = new Settings();

            settings.Connection = "Pooling=false;Integrated Security=SSPI;Persist Security Info=False;Data Source=(local);Initial Catalog=master;";
            settings.Mode = UserModeEnum.SingleFileMode;
            settings.ShouldUpdateVersionTable = false;

            DatabaseUpgrader du = new DatabaseUpgrader();

            SQLFileCollection sqlFileCollection = new SQLFileCollection();

            sqlFileCollection.Add( new SQLFile( new FileInfo(AppDomain.CurrentDomain.BaseDirectory+"./Samples/DropSampleDatabase.sql")) );
            du.SQLFileProcessStatus += new DatabaseUpgrader.SQLFileProcessStatusEventHandler(du_SQLFileProcessStatus); 
            du.SQLFileProcessFinished += new DatabaseUpgrader.SQLFileProcessFinishedEventHandler(du_SQLFileProcessFinished);
            du.UpgradeDatabaseError += new DatabaseUpgrader.UpgradeDatabaseErrorEventHandler(du_UpgradeDatabaseError);
            du.UpgradeDatabase(sqlFileCollection, settings, "", true);
        }

		/// <summary>
		/// Connects to master because the database does not exist yet; IsNewDatabase and FolderPath
		/// tell the upgrader and the file finder to treat the sample folder's scripts as building a
		/// new database.
		/// </summary>
		private void CreateSSWSQLDEPLOYNorthWindSample()
		{
			Settings settings = new Settings();
			settings.Connection = "Pooling=false;Integrated Security=SSPI;Persist Security Info=False;Data Source=(local);Initial Catalog=master;";
			settings.IsNewDatabase = true;

			settings.FolderPath = AppDomain.CurrentDomain.BaseDirectory+"./Samples/DatabaseSQLScripts";

			DatabaseUpgrader du = new DatabaseUpgrader();

			SQLFileFinder sqlFileFinder = new SQLFileFinder();

			// Fill reads the scripts from the folder in settings; enabling all of them next makes
			// EnabledFiles return every script found, whatever each one's default state.
			sqlFileFinder.Fill(settings);

			sqlFileFinder.SetEnabledOnAllFiles(true);

			SQLFileCollection sqlFileCollection = sqlFileFinder.EnabledFiles();

			du.SQLFileProcessStatus += new DatabaseUpgrader.SQLFileProcessStatusEventHandler(du_SQLFileProcessStatus); 
			du.SQLFileProcessFinished += new DatabaseUpgrader.SQLFileProcessFinishedEventHandler(du_SQLFileProcessFinished);
			du.UpgradeDatabaseError += new DatabaseUpgrader.UpgradeDatabaseErrorEventHandler(du_UpgradeDatabaseError);
			du.UpgradeDatabase(sqlFileCollection, settings, "", true);
		}

		private void du_SQLFileProcessStatus(object sender, SQLFileStatusEventArgs e)
		{
			// Each status event prints one star, and a new file name first prints a header, so the
			// output reads "Working on file: ver0001.sql" then "****".
			if (lastRanScript != e.File.SQLFileInfo.Name)
			{
				lastRanScript = e.File.SQLFileInfo.Name;
                Console.WriteLine("");
              
				Console.WriteLine("Working on file: " + e.File.SQLFileInfo.Name);
			}
			
            Console.Write("*");
		}

		/// <summary>
		/// On success prints the file count and elapsed seconds; on failure prints the failing
		/// file, the error message and the command text that raised it.
		/// </summary>
		private void du_SQLFileProcessFinished(object sender, SQLFileFinishedEventArgs e)
		{
			if (e.IsSuccess == true)
			{
				Console.WriteLine("");
				Console.WriteLine("Database upgraded successfully");
				Console.WriteLine("");
				Console.WriteLine("Ran " + e.FilesRun.Count.ToString() + " files");
				Console.WriteLine("TimeTaken: " + e.TimeTaken.TotalSeconds.ToString() + " Seconds");

			}
			else
			{
				Console.WriteLine("");
				Console.WriteLine("There was an error processing file " +
					"‘" + e.ErrorStructure.File.SQLFileInfo.Name + "’");
				Console.WriteLine("The error was: " + e.ErrorStructure.ErrorMessage);
				Console.WriteLine("");
				Console.WriteLine("The command that had the error was: " + e.ErrorStructure.ErrorCmdText);
			}

		}

		private void du_UpgradeDatabaseError(object sender, UpgradeDatabaseErrorArgs e)
		{
			Console.WriteLine("");
			Console.WriteLine("Error: " + e.ErrorException.Message);
		}
	}

	/// <summary>
	/// Logic for using relection to test private methods
	/// </summary>
	public class Reflection
	{

		// Get non-static fields value:
		public static object GetField(string FieldName, object instance)
		{
			// Searches the runtime type, so a private field declared in a base class is not found;
			// the overload taking a type covers that case. An unknown name makes GetField return
			// null and the GetValue call throw.
			Type type = instance.GetType();
			return type.GetField(FieldName, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic).GetValue(instance);
		}
		
		// Get non-static fields value from base class:
		public static object GetField(string FieldName, object instance, Type type)
		{
			return type.GetField(FieldName, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic).GetValue(instance);
		}

		// Set non-static field value:
		public static void SetField(string FieldName, object instance, object value)
		{
			Type type = instance.GetType();
			// The flags leave out Public, so only non-public fields can be set this way.
			type.GetField(FieldName, BindingFlags.Instance | BindingFlags.NonPublic).SetValue(instance, value);
		}

		// Set non-static field value from base class:
		public static void SetField(string FieldName, object instance, Type type, object value)
		{
			type.GetField(FieldName, BindingFlags.Instance | BindingFlags.NonPublic).SetValue(instance, value);
		}

		// Get non-static method for any access modifier:
		public static object InvokeMethod(string methodName, object instance, object[] args)
		{
			try
			{
				return instance.GetType().InvokeMember(methodName, BindingFlags.InvokeMethod | BindingFlags.Instance | BindingFlags.NonPublic |
					BindingFlags.Public, Type.DefaultBinder, instance, args);
			}
			catch (Exception ex)
			{
				// Errors thrown by the called method arrive wrapped with the real one as
				// InnerException, which is rethrown so tests see its own type; a lookup failure
				// has no inner exception and becomes an ArgumentException.
				if (ex.InnerException != null)
					throw ex.InnerException;
				else
					throw new System.ArgumentException("InvokeMethod failed.");
			}
		}


		// Get non-static method for any access modifier from base class:
		public static object InvokeMethod(string methodName, object instance, object[] args, Type type)
		{
			try
			{
				// Searching the given type instead of the instance's type reaches non-public
				// methods declared on that type, such as SetValueInQueryString.
				return type.InvokeMember(methodName, BindingFlags.InvokeMethod | BindingFlags.Instance | BindingFlags.NonPublic |
					BindingFlags.Public, Type.DefaultBinder, instance, args);
			}
			catch (Exception ex)
			{
				if (ex.InnerException != null)
					throw ex.InnerException;
				else
					throw new System.ArgumentException("InvokeMethod failed.");
			}
		}

		// Get non-static Property value:
		public static object ReadProperty(string propertyName, object instance)
		{
			// A property getter is compiled to a method named "get_" plus the property name, so it
			// can be invoked like any method with no arguments.
			return Reflection.InvokeMethod("get_" + propertyName, instance, null);
		}

		// Get non-static Property value from base class:
		public static object ReadProperty(string propertyName, object instance, Type type)
		{
			return Reflection.InvokeMethod("get_" + propertyName, instance, null, type);
		}

		// Set non-static Property value:
		public static void WriteProperty(string propertyName, object instance, object value)
		{
			// The setter method is named "set_" plus the property name and takes the new value as
			// its one argument.
			Reflection.InvokeMethod("set_" + propertyName, instance, new object[] {value});
		}
        

		// Get static field value:
		public static object GetStaticField(string fieldName, Type type)
		{
			// Static fields have no instance, so null is passed to GetValue.
			return type.GetField(fieldName, BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic).GetValue(null);
		}

		// Set static field value:
		public static void SetStaticField(string fieldName, Type type, Object value)
		{
			type.GetField(fieldName, BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic).SetValue(null, value);
		}

		// Invoke static method:
		public static object InvokeStaticMethod(string methodName, Type type, object[] args)
		{
			try
			{
				// Static methods are invoked with a null target; errors are unwrapped the same way
				// as for instance methods.
				return type.InvokeMember(methodName, BindingFlags.InvokeMethod | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Static, Type.DefaultBinder, null, args);
			}
			catch (Exception ex)
			{
				if (ex.InnerException != null)
					throw ex.InnerException;
				else
					throw new System.ArgumentException("InvokeMethod failed.");
			}
		}
        
		// Get custom attribute of a property:
		public static object[] GetPropertyAttributes(string name, Type type, Type attribute)
		{
			try
			{
				// GetProperty with only a name finds public properties; a missing one gives null,
				// the next call throws, and with no inner exception that becomes an
				// ArgumentException.
				System.Reflection.PropertyInfo pI = type.GetProperty(name);
				return pI.GetCustomAttributes(attribute, false);
			}
			catch (Exception ex)
			{
				if (ex.InnerException != null)
					throw ex.InnerException;
				else
					throw new System.ArgumentException("GetPropertyAttributes failed.");
			}
		} 
	}
}
