namespace NumericTextBox
{
	public partial class NumericTextBox : global::System.Windows.Forms.TextBox
	{
		//Required by the designer
		private global::System.ComponentModel.IContainer components = null;
		//NumericTextBox overrides dispose to clean up the component list.
		[global::System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			if (disposing) {
				if ((components != null)) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		[global::System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.BackColor = global::System.Drawing.Color.DeepSkyBlue;
			this.Font = new global::System.Drawing.Font("GHANSHYAM", 14.25f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
			Text = "1";
		}
	}
}
