// Stand-in for the Crystal Reports engine (its ActiveX report control), which can't be had here.
// It keeps the settings that AxCrystal.AxCrystalReport forwards; setting Action to 1 runs the
// report, which here writes one line with the report request to standard output. No rendering.
using System;

namespace Crystal
{
	/// <summary>The engine's event interface; the project handles none of its events.</summary>
	public interface CrystalReportEvents
	{
	}

	public class CrystalReport
	{
		public bool WindowShowExportBtn { get; set; }
		public bool WindowShowProgressCtls { get; set; }
		public bool WindowShowSearchBtn { get; set; }
		public bool WindowShowPrintBtn { get; set; }
		public string ReportTitle { get; set; } = "";
		public string ReportFileName { get; set; } = "";
		public string Connect { get; set; } = "";
		public string SelectionFormula { get; set; } = "";

		private short action;
		public short Action
		{
			get { return action; }
			set
			{
				action = value;
				if (value == 1)
					Console.WriteLine("Crystal report: file=" + ReportFileName + " | selection=" + SelectionFormula + " | title=" + ReportTitle + " | connect=" + Connect);
			}
		}
	}
}
