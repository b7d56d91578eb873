using System.Windows.Forms;
using Microsoft.VisualBasic;
using global::System;
using global::System.Collections.Generic;
using global::System.Data.SqlTypes;
using global::System.Data.SqlClient;
using global::System.Data.Sql;
using global::System.Text.RegularExpressions;

namespace NumericTextBox
{
	public partial class NumericTextBox : TextBox
	{
		public NumericTextBox()
		{
			NumericTextBox textBox = this;
			KeyPress += NumericTextBox_KeyPress;
			textBox.InitializeComponent();
		}

		private void NumericTextBox_KeyPress(object sender, KeyPressEventArgs e)
		{
			int ch = (int)Strings.Asc(e.KeyChar);
			//' 0-9 numbers, bksp, del, enter keys   
			int code = ch;
			// Keys values for digits, backspace and enter equal their character codes (48-57, 8,
			// 13).
			if (code >= (int)Keys.D0 && code <= (int)Keys.D9 || code == (int)Keys.Back)
			{
			} else if (code == (int)Keys.Return) {
			} else if (code == (int)Keys.Delete) {
				// Keys.Delete is 46, the code of '.', so a point is refused once Text holds one;
				// InStr returns 0 only when absent.
				if ((int)Strings.InStr(Text, ".", CompareMethod.Binary) != 0) {
					ch = 0;
				}
			} else {
				ch = 0;
			}
			//' cancel keystroke if ch = 0  
			if ((int)ch == 0) {
				e.Handled = true;
			} else {
				e.Handled = false;
			}
		}
	}
}
