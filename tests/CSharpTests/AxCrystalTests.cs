/*
 * Hosts an AxCrystalReport on a form, sets its file, selection formula and title, then expects
 * setting Action to 1 to print all three to the console.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using Xunit;

public class AxCrystalTests
{
	[Fact]
	public void ReportControlOnAFormRunsTheReportItWasGiven()
	{
		var form = new Form();
		var report = new AxCrystal.AxCrystalReport();
		((ISupportInitialize)report).BeginInit();
		form.Controls.Add(report);
		((ISupportInitialize)report).EndInit();
		report.ReportFileName = "Reports\\ItemBarCodeQr.rpt";
		report.SelectionFormula = "{S_BCodeItem.c015BNo} = 'AB12'";
		report.ReportTitle = "Labels";
		var output = new StringWriter();
		var console = Console.Out;
		// Captured so the assertion can read the printed line; the finally block restores the
		// console writer.
		Console.SetOut(output);
		try { report.Action = 1; }
		finally { Console.SetOut(console); }
		Assert.Contains("file=Reports\\ItemBarCodeQr.rpt | selection={S_BCodeItem.c015BNo} = 'AB12' | title=Labels", output.ToString());
	}
}
