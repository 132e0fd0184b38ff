/*
 * Reads three numbered command-line options, passes the table name and mode flag to a date
 * dimension modeller, and shows it for the given file. Any failure, including a bad or missing
 * option, ends in a message box.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace DateDim {
	[StandardModule]
	internal sealed class modDateDim {
		[STAThread]
		public static void Main() {
			DateDimensionBuilder.ALDateDimensionModeller DateDimensionModeller = new DateDimensionBuilder.ALDateDimensionModeller();
			string FileName;
			bool PervasiveMode;
			string DateDimensionName;
			try {
				if (DateDim.My.MyProject.Application.CommandLineArgs.Count == 3) {
					string[] CommandLineFields = ParseCommandLine();
					FileName = CommandLineFields[0];
					// Slot 1 must convert to Boolean, or the conversion throws into the catch
					// below.
					PervasiveMode = Conversions.ToBoolean(CommandLineFields[1]);
					DateDimensionName = CommandLineFields[2];
				}
				else {
					throw new Exception("Must Supply 3 Command line arguments to DateDim.exe.");
				}
				DateDimensionModeller.DateDimTableName = DateDimensionName;
				DateDimensionModeller.PervasiveMode = PervasiveMode;
				DateDimensionModeller.Show(FileName);
			}
			catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				MessageBox.Show(ex.Message);
				Application.Exit();
				ProjectData.ClearProjectError();
			}
			finally {
				DateDimensionModeller = null;
			}
		}

		private static string[] ParseCommandLine() {
			string[] CommandLineFields = new string[3];
			foreach(string CommandLineOption in DateDim.My.MyProject.Application.CommandLineArgs) {
				if (Operators.CompareString(CommandLineOption.Substring(0, 1), "-", false) != 0) {
					throw new Exception("Command Line args must be in the form\"-[n]\"");
				}
				if (Information.IsNumeric(CommandLineOption.Substring(1, 1))) {
					long OptionIndex = Conversions.ToLong(CommandLineOption.Substring(1, 1));
					// Digit n fills slot n-1, so "-2True" stores "True" in slot 1. A digit of 0 or
					// above 3 falls outside the array and throws, and a repeated digit overwrites
					// its slot, leaving another one null.
					CommandLineFields[checked((int)(OptionIndex - 1L))] = CommandLineOption.Substring(2);
				}
				else {
					throw new Exception("Command Line args must be in the form\"-[n]\"");
				}
			}
			return CommandLineFields;
		}
	}
}
