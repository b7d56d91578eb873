// A form holding the report control runs one report: AxCrystalExample.exe [report file] [selection]
using System;
using System.ComponentModel;
using System.Windows.Forms;

/// <summary>
/// Runs one report from a form. EndInit creates the engine object that every report property
/// forwards to, so the properties can only be set after it. On Load the file and selection come
/// from the arguments or the defaults, Action 1 runs the report, and the form closes.
/// </summary>
class Program
{
	[STAThread]
	static void Main(string[] args)
	{
		var form = new Form { Text = "AxCrystal example" };
		var report = new AxCrystal.AxCrystalReport();
		((ISupportInitialize)report).BeginInit();
		form.Controls.Add(report);
		((ISupportInitialize)report).EndInit();
		form.Load += (s, e) =>
		{
			report.ReportFileName = args.Length > 0 ? args[0] : "Reports\\ItemBarCodeQr.rpt";
			report.SelectionFormula = args.Length > 1 ? args[1] : "{S_BCodeItem.c015BNo} = 'AB12'";
			report.Action = 1;
			form.Close();
		};
		Application.Run(form);
	}
}
