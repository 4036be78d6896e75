/*
 * Compares two SQL script files into an HTML table of differences (moved here from the web
 * sample's DBUtils so that the wizard's business layer and the web pages share one body). It runs
 * a line diff, then maps each changed block back to the whole GO-delimited statements that
 * contain it, using the private splitting and lookup helpers.
 */
using System;

namespace CYVETO.Framework.Utilities
{
	public sealed class ScriptDiff
	{
		private ScriptDiff()
		{
		}

		// This method splits up a string that's delimited by "GO"'s, it returns a string array
		private static string[] SplitByGoes(string stringWithGos)
		{
			// Example: "SELECT 1\nGO\r\nSELECT 2" gives "SELECT 1" and "\n\r\nSELECT 2". Each
			// later piece starts at the newline before its GO, and the Replace below strips that
			// GO. An empty input yields an empty array.
			int currentPos=0;
			int newPos =0;
			System.Collections.ArrayList list = new System.Collections.ArrayList();

			while (newPos < stringWithGos.Length)
			{
				// currentPos sits on the "\n" of the previous marker, so searching from
				// currentPos+4 steps past "\nGO\r". Searching from currentPos itself would find
				// the same marker again, and the loop would never advance. With no further marker,
				// the rest of the string becomes the last piece.
				newPos = stringWithGos.IndexOf("\nGO\r",currentPos+4);
				if (newPos==-1)
				{
					newPos = stringWithGos.Length;
				}
				string TempString = stringWithGos.Substring(currentPos, newPos-currentPos);
				TempString = TempString.Replace("GO","");
				list.Add(TempString);
				currentPos = newPos;
			}
			return  (string[]) list.ToArray(typeof(string));
		}


		// Finds a SQL statement that is in a string array of GO delimited statements, returns the values
		// from that array
		private static string FindGoWithText(string[] gos,string text)
		{
			// Line-break characters are trimmed from both ends of the search text and of each
			// statement, so pieces cut at different points still compare. The first statement
			// containing the text wins, and "" means none did. An empty text matches the first
			// statement, because IndexOf of an empty string is 0.
			text = text.Trim("\n\r".ToCharArray());
			foreach(string go in gos)
			{
				if (go.Trim("\n\r".ToCharArray()).IndexOf(text)!=-1)
				{
					return go.Trim("\n\r".ToCharArray());
				}
			}
			return "";
		}


		// Returns the line number of lineText in fullText.
		private static int GetLineNumber(string fullText, string lineText)
		{
			int lineNumber=0;
			// Counts the lines from the start through the first character of the first match.
			// Example: fullText "a\nb\nc" and lineText "c" give position 4, prefix "a\nb\nc" and 3
			// lines. When lineText is absent, position is -1, the prefix is empty and the result
			// is 1.
			int position = fullText.IndexOf(lineText);
			string tempString = fullText.Substring(0,position+1);
			string[] lines = tempString.Split("\n".ToCharArray());
			lineNumber=lines.Length;
			return lineNumber;
		}


		// Compares the two scripts passed in as filenames.
		static public bool CompareScripts(string script1, string script2, ref string differenceText)
		{
			// read in the files
			System.IO.StreamReader reader = new System.IO.StreamReader(script1);
			// From here on the path parameters hold the file contents instead of the names.
			script1 = reader.ReadToEnd();
			reader.Close();
			reader = new System.IO.StreamReader(script2);
			script2 = reader.ReadToEnd();
			reader.Close();

			var diff = new CYVETO.Framework.Utility.Diff.Diff();
			// Each difference carries lines from the first script in Value1, lines from the second
			// in Value2, and a DifferenceType. Either value may be null. The Count of this list
			// decides the return value.
			var differences = diff.Differences(script1.Split('\n'), script2.Split('\n'));

			// Split the scripts into GO delimited SQL statements
			string[] gosScript1 = SplitByGoes(script1);
			string[] gosScript2 = SplitByGoes(script2);

			differenceText = "<br><b>Differences :</b><br><br><table border=0 cellspacing=0 cellpadding=4 ><tr bgcolor=#cccccc><th align=left>Difference Type</th><th align=left>SQL Statement</th></tr>";
			for (int i=0; i < differences.Count; i++)
			{
				string gos1 ="";
				if (differences[i].Value1 != null)
				{
					foreach(string line in differences[i].Value1)
					{
						gos1+=line+"\n";
					}
				}

				// The changed lines are rejoined and split at GO markers. Each fragment is then
				// replaced by the whole statement of the first script that contains it, so the
				// report shows complete statements rather than single lines. A fragment found in
				// no statement adds only "<br>".
				string[] tempGos1 = SplitByGoes(gos1);
				gos1="";
				foreach(string tempGo in tempGos1)
				{
					gos1+=FindGoWithText(gosScript1,tempGo)+"<br>";
				}

				
				string gos2 ="";
				if (differences[i].Value2 != null)
				{
					foreach(string line in differences[i].Value2)
					{
						gos2+=line+"\n";
					}
				}
				string[] tempGos2 = SplitByGoes(gos2);
				gos2="";
				foreach(string tempGo in tempGos2)
				{
					gos2+=FindGoWithText(gosScript2,tempGo)+"\n";
				}

				// A leading "<br>" appears when the first fragment matched no statement. It is cut
				// so the cell does not open with a blank line.
				if (gos1.StartsWith("<br>"))
				{
					gos1 = gos1.Remove(0,4);
				}
				if (gos2.StartsWith("<br>"))
				{
					gos2 = gos2.Remove(0,4);
				}

				// Row colour follows the difference type: green for Added, red for Deleted and
				// yellow otherwise. The second switch shows only the new statements for Added,
				// only the old ones for Deleted, and both for any other type.
				switch(differences[i].DifferenceType)
				{
					case CYVETO.Framework.Utility.Diff.DifferenceTypes.Added:
						differenceText += "<tr bgcolor=#40f040>";
						break;
					case CYVETO.Framework.Utility.Diff.DifferenceTypes.Deleted:
						differenceText += "<tr bgcolor=#f04040>";
						break;
					default:
						differenceText += "<tr bgcolor=#f0f040>";
						break;
				}
				differenceText += "<td valign=top><b>";
				differenceText += differences[i].DifferenceType.ToString();
				differenceText += "</b></td>";
				differenceText += "<td>";

				switch(differences[i].DifferenceType)
				{
					case CYVETO.Framework.Utility.Diff.DifferenceTypes.Added:
						differenceText+=gos2;
						break;
					case CYVETO.Framework.Utility.Diff.DifferenceTypes.Deleted:
						differenceText+=gos1;
						break;
					default:
						differenceText += "<I><b>Changed From:</b></I><br>";
						differenceText += gos1;
						differenceText += "<br><I><b>Changed To:</I></b><br>";
						differenceText += gos2;
						break;
				}
				
				differenceText += "</td>";
				differenceText += "</tr>";
				differenceText += "<tr><td colspan=3 height=5 bgcolor=#cccccc></td></tr>";
			}
			differenceText += "</table>";
			// Line breaks and tabs from the scripts become HTML so that statement layout survives
			// in the browser. This runs over the whole table, markup included.
			differenceText = differenceText.Replace("\r\n","<br>");
			differenceText = differenceText.Replace("\t","&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;");

			// True only when the diff found nothing. differenceText then still holds an empty
			// table with just its header row.
			if (differences.Count==0)
			{
				return true;
			}
			else
			{
				return false;
			}
		}
	}
}
