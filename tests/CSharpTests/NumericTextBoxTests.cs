/*
 * Feeds single key presses to a NumericTextBox holding given text and checks which ones it
 * refuses; a point passes after 12 but is refused after 1.2.
 */
using System.Reflection;
using System.Windows.Forms;
using Xunit;

public class NumericTextBoxTests
{
	static bool Refused(TextBox box, string text, char ch)
	{
		box.Text = text;
		var e = new KeyPressEventArgs(ch);
		// OnKeyPress is protected, so it is invoked through reflection.
		typeof(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(box, new object[] { e });
		return e.Handled;
	}

	[Fact]
	public void DigitsBackspaceEnterAndOnePointPassOthersAreRefused()
	{
		var box = new NumericTextBox.NumericTextBox();
		Assert.False(Refused(box, "1", '7'));
		Assert.False(Refused(box, "1", '\b'));
		Assert.False(Refused(box, "1", '\r'));
		Assert.False(Refused(box, "12", '.'));
		Assert.True(Refused(box, "1.2", '.'));
		Assert.True(Refused(box, "1", 'a'));
		Assert.True(Refused(box, "1", '-'));
	}
}
