/*
 * Reads series data from the command line or a delimited text file into a DataTable, binds it to a
 * chart, and saves the chart as an image at the output path. Main wraps Run, returning 2 for a
 * LicenseException and 1 for format, I/O or argument errors; any other exception propagates. Run
 * handles arguments in order, and each option consumes the next argument. A later data file
 * replaces the table, dropping series given before it.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.IO;
using SysaVo.ChartFX;

namespace SysaVo.ChartFX.Example
{
	/// <summary>
	/// Draws a chart of a few series and saves it as a PNG:
	///   SysaVoChartExample out.png [--gallery Line] [--title Text] [--ytitle Text] [--decimals N]
	///                              (data.txt | Name=1,2,3 ...)
	/// A data file has a header line (label column, then one name per series) and one line per
	/// point: the point's label, then its values, separated by tabs, semicolons or commas.
	/// </summary>
	public static class Program
	{
		public static int Main(string[] args)
		{
			try
			{
				return Run(args);
			}
			catch (LicenseException e)
			{
				Console.Error.WriteLine("No chart licence: " + e.Message);
				return 2;
			}
			catch (Exception e) when (e is FormatException || e is IOException || e is ArgumentException)
			{
				Console.Error.WriteLine(e.Message);
				return 1;
			}
		}

		public static int Run(string[] args)
		{
			if (args.Length < 2)
			{
				Console.Error.WriteLine("usage: SysaVoChartExample out.png [--gallery Line] [--title Text] [--ytitle Text] [--decimals N] (data.txt | Name=1,2,3 ...)");
				return 1;
			}
			string output = args[0];
			Gallery gallery = Gallery.Line;
			string title = null, yTitle = null;
			// -1 means unset; only a value of 0 or more switches the Y labels to a fixed number of
			// decimals.
			int decimals = -1;
			DataTable table = null;
			for (int i = 1; i < args.Length; i++)
			{
				switch (args[i])
				{
					case "--gallery": gallery = (Gallery) Enum.Parse(typeof(Gallery), args[++i], true); break;
					case "--title": title = args[++i]; break;
					case "--ytitle": yTitle = args[++i]; break;
					case "--decimals": decimals = int.Parse(args[++i], CultureInfo.InvariantCulture); break;
					default:
						// The '=' must come after at least one character, so an argument like
						// "=1,2" is read as a file path.
						if (args[i].IndexOf('=') > 0)
							table = AddSeries(table, args[i]);
						else
							table = ReadFile(args[i]);
						break;
				}
			}
			if (table == null)
				throw new ArgumentException("no data given");

			using (Chart chart = new Chart())
			{
				chart.Size = new Size(640, 400);
				chart.Gallery = gallery;
				chart.DataSource = table;
				if (title != null)
				{
					TitleDockable t = new TitleDockable();
					t.Text = title;
					chart.Titles.Add(t);
				}
				if (yTitle != null)
					chart.AxisY.Title.Text = yTitle;
				if (decimals >= 0)
				{
					chart.AxisY.LabelsFormat.Format = AxisFormat.FreeDecimal;
					chart.AxisY.LabelsFormat.Decimals = decimals;
				}
				chart.ExportSize = chart.Size;
				using (FileStream fs = File.Create(output))
					chart.Export(FileFormat.Bitmap, fs);
			}
			Console.WriteLine(output);
			return 0;
		}

		/// <summary>A series from the command line: Name=1,2,3 (points labelled 1, 2, 3 …).</summary>
		static DataTable AddSeries(DataTable table, string arg)
		{
			int eq = arg.IndexOf('=');
			string[] values = arg.Substring(eq + 1).Split(',');
			if (table == null)
			{
				table = new DataTable();
				table.Columns.Add("Point", typeof(string));
			}
			// The new series becomes the last column, which the value loop below addresses as
			// Columns.Count - 1.
			table.Columns.Add(arg.Substring(0, eq), typeof(double));
			// Rows are added only when this series is longer than every earlier one. For example,
			// A=1,2 then B=5,6,7 gives labels 1, 2 and 3, and A's third cell stays DBNull.
			while (table.Rows.Count < values.Length)
				table.Rows.Add((table.Rows.Count + 1).ToString(CultureInfo.InvariantCulture));
			for (int p = 0; p < values.Length; p++)
				table.Rows[p][table.Columns.Count - 1] = double.Parse(values[p], CultureInfo.InvariantCulture);
			return table;
		}

		static DataTable ReadFile(string path)
		{
			string[] lines = File.ReadAllLines(path);
			// A decimal comma in the file would split a value in two, because ',' is one of the
			// separators.
			char[] seps = { '\t', ';', ',' };
			DataTable table = new DataTable();
			string[] head = lines[0].Split(seps);
			table.Columns.Add(head[0].Trim(), typeof(string));
			for (int c = 1; c < head.Length; c++)
				table.Columns.Add(head[c].Trim(), typeof(double));
			// The header fixes the columns: the first holds string labels and the rest hold
			// doubles.
			for (int l = 1; l < lines.Length; l++)
			{
				if (lines[l].Trim().Length == 0)
					continue;
				string[] cells = lines[l].Split(seps);
				DataRow row = table.NewRow();
				row[0] = cells[0].Trim();
				// A short row leaves its remaining values DBNull, and cells beyond the header's
				// count are ignored.
				for (int c = 1; c < head.Length && c < cells.Length; c++)
					row[c] = double.Parse(cells[c].Trim(), CultureInfo.InvariantCulture);
				table.Rows.Add(row);
			}
			return table;
		}
	}
}
