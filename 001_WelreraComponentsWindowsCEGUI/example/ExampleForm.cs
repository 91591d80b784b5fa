namespace Welrera.Components.WindowsCEGUI.Example
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;

	/// <summary>
	/// Example program: a form with two text boxes, each with a calculator attached. No licence
	/// key is set, so closing a keypad resets its box to 0.
	/// </summary>
	public class ExampleForm : Form
	{
		public ExampleForm()
		{
			// a device's full-screen form sits at the screen's left, below its 24-pixel title bar,
			// which Display allows for when it keeps the keypad on the screen
			this.StartPosition = FormStartPosition.Manual;
			this.Location = new Point(0, 24);
			this.ClientSize = new Size(240, 268);
			this.Text = "Calculator";
			// the keypad's 20-pixel buttons take the form's font: a device's small font, as Mono's
			// default is too tall for their captions
			this.Font = new Font(this.Font.FontFamily, 7f);

			TextBox txtAmount = AddBox("Amount:", 10);
			TextBox txtRounded = AddBox("Rounded to 2 places:", 140);

			new Calculator(txtAmount);
			new Calculator(txtRounded, 2);
		}

		private TextBox AddBox(string caption, int top)
		{
			Label label = new Label();
			label.Text = caption;
			label.Location = new Point(10, top);
			label.Size = new Size(220, 20);
			this.Controls.Add(label);

			// the calculator needs the text box to sit on the form already
			TextBox textBox = new TextBox();
			textBox.Location = new Point(110, top + 22);
			textBox.Size = new Size(120, 24);
			this.Controls.Add(textBox);
			return textBox;
		}

		[STAThread]
		static void Main()
		{
			Application.Run(new ExampleForm());
		}
	}
}
