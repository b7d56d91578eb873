using System.ComponentModel;
using System.Windows.Forms;

namespace AxCrystal
{
	/// <summary>
	/// The report control that forms hold. It is a plain Control rather than an AxHost, so it can be
	/// shown where no ActiveX host exists; once initialised it drives the report engine directly.
	/// </summary>
	public class AxCrystalReport : Control, ISupportInitialize
	{
		private Crystal.CrystalReport ocx;
		private AxCrystalReportEventMulticaster eventMulticaster;

		public AxHost.State OcxState { get; set; }

		public void BeginInit()
		{
		}

		public void EndInit()
		{
			ocx = new Crystal.CrystalReport();
			eventMulticaster = new AxCrystalReportEventMulticaster(this);
		}

		public bool WindowShowExportBtn { get { return ocx.WindowShowExportBtn; } set { ocx.WindowShowExportBtn = value; } }
		public bool WindowShowProgressCtls { get { return ocx.WindowShowProgressCtls; } set { ocx.WindowShowProgressCtls = value; } }
		public bool WindowShowSearchBtn { get { return ocx.WindowShowSearchBtn; } set { ocx.WindowShowSearchBtn = value; } }
		public bool WindowShowPrintBtn { get { return ocx.WindowShowPrintBtn; } set { ocx.WindowShowPrintBtn = value; } }
		public string ReportTitle { get { return ocx.ReportTitle; } set { ocx.ReportTitle = value; } }
		public string ReportFileName { get { return ocx.ReportFileName; } set { ocx.ReportFileName = value; } }
		public string Connect { get { return ocx.Connect; } set { ocx.Connect = value; } }
		public string SelectionFormula { get { return ocx.SelectionFormula; } set { ocx.SelectionFormula = value; } }
		public short Action { get { return ocx.Action; } set { ocx.Action = value; } }
	}
}
