using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace NumericTextBox
{
	public partial class NumericTextBox : TextBox
	{
		public NumericTextBox()
		{
			KeyPress += NumericTextBox_KeyPress;
			InitializeComponent();
		}

		private void NumericTextBox_KeyPress(object sender, KeyPressEventArgs e)
		{
			int ch = Strings.Asc(e.KeyChar);
			//' 0-9 numbers, bksp, del, enter keys   
			// Keys values for digits, backspace and enter equal their character codes (48-57, 8,
			// 13).
			if (ch >= (int)Keys.D0 && ch <= (int)Keys.D9 || ch == (int)Keys.Back)
			{
			} else if (ch == (int)Keys.Return) {
			} else if (ch == (int)Keys.Delete) {
				// Keys.Delete is 46, the code of '.', so a point is refused once Text holds one;
				// InStr returns 0 only when absent.
				if (Strings.InStr(Text, ".", CompareMethod.Binary) != 0) {
					ch = 0;
				}
			} else {
				ch = 0;
			}
			//' cancel keystroke if ch = 0  
			if (ch == 0) {
				e.Handled = true;
			} else {
				e.Handled = false;
			}
		}
	}
}
