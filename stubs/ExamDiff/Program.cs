/*
 * Stand-in for the ExamDiff visual file compare tool: ExamDiff file1 file2 [/w] [/b] [/t] [/i]
 * [/o:output]. It compares the two files line by line with the framework's diff engine, ignoring
 * case (/i), all white space (/w), changes in the amount of white space (/b) or trailing white
 * space (/t). With /o: it writes the differences to that file, only when the files differ;
 * without it, it prints them. Exit code 1 means the files differ.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using CYVETO.Framework.Utility.Diff;

class Program
{
	static int Main(string[] args)
	{
		List<string> files = new List<string>();
		string output = null, switches = "";
		foreach (string arg in args)
		{
			if (arg.StartsWith("/o:", StringComparison.OrdinalIgnoreCase)) output = arg.Substring(3);
			else if (arg.StartsWith("/")) switches += arg.ToLowerInvariant();
			else files.Add(arg);
		}
		if (files.Count != 2)
		{
			Console.Error.WriteLine("usage: ExamDiff file1 file2 [/w] [/b] [/t] [/i] [/o:output]");
			return 2;
		}
		string[] lines1 = File.ReadAllLines(files[0]), lines2 = File.ReadAllLines(files[1]);
		DiffCollection differences = new Diff().Differences(Normalize(lines1, switches), Normalize(lines2, switches));
		StringBuilder report = new StringBuilder();
		foreach (Difference d in differences)
		{
			if (d == null) continue;
			report.AppendFormat("{0} at line {1}", d.DifferenceType, d.Index1 + 1).AppendLine();
			AppendLines(report, "< ", d.Value1);
			AppendLines(report, "> ", d.Value2);
		}
		if (output == null) Console.Write(report.Length == 0 ? "Files are identical" + Environment.NewLine : report.ToString());
		else if (report.Length > 0) File.WriteAllText(output, report.ToString());
		return report.Length == 0 ? 0 : 1;
	}

	static void AppendLines(StringBuilder report, string prefix, object[] lines)
	{
		foreach (object line in lines)
			if (line != null) report.Append(prefix).AppendLine(line.ToString());
	}

	static object[] Normalize(string[] lines, string switches)
	{
		object[] result = new object[lines.Length];
		for (int i = 0; i < lines.Length; i++)
		{
			string line = lines[i];
			if (switches.Contains("/w")) line = Regex.Replace(line, @"\s+", "");
			else if (switches.Contains("/b")) line = Regex.Replace(line.Trim(), @"\s+", " ");
			else if (switches.Contains("/t")) line = line.TrimEnd();
			if (switches.Contains("/i")) line = line.ToLowerInvariant();
			result[i] = line;
		}
		return result;
	}
}
