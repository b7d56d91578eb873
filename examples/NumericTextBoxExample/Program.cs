// A form holding the numeric text box; type into it, and its text is printed as it changes.
using System;
using System.Windows.Forms;

class Program
{
	[STAThread]
	static void Main()
	{
		var form = new Form { Text = "NumericTextBox example" };
		var box = new NumericTextBox.NumericTextBox { Width = 200 };
		form.Controls.Add(box);
		box.TextChanged += (s, e) => Console.WriteLine("Text: " + box.Text);
		Application.Run(form);
	}
}
