/*
 * xUnit tests that attach Calculator keypads to text boxes on a 240 by 268 form at the screen's
 * top-left corner, then drive them only through clicks. Each test finds the orange "=" show button
 * beside its box, opens the keypad and clicks keys by caption, then checks the box's text and the
 * keypad's place and visibility. Each test gets a fresh form from the constructor, and Dispose
 * disposes it afterwards. Expected texts are built with the current culture's ToString and
 * separator, so the checks hold in any locale.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Welrera.Components.WindowsCEGUI;
using Xunit;

// the forms share one UI, so the tests run one at a time
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Welrera.Components.WindowsCEGUI.Tests
{
	public class CalculatorTests : IDisposable
	{
		private readonly Form form = new Form();

		public CalculatorTests()
		{
			form.StartPosition = FormStartPosition.Manual;
			form.Location = new Point(0, 0);
			form.ClientSize = new Size(240, 268);
		}

		public void Dispose()
		{
			form.Dispose();
		}

		private TextBox AddBox(Control parent, int top)
		{
			TextBox box = new TextBox();
			box.Location = new Point(100, top);
			box.Size = new Size(120, 24);
			parent.Controls.Add(box);
			return box;
		}

		private static Button ShowButton(TextBox box)
		{
			// only the box's own parent is searched, so the keypad's "=" key, a child of the
			// Calculator, is not counted; Single throws unless exactly one "=" button overlaps the
			// box, which the show button does by sitting 3 pixels past its bottom-right corner
			return box.Parent.Controls.OfType<Button>().Single(b => b.Text == "=" && b.Bounds.IntersectsWith(box.Bounds));
		}

		// clicks the show button, then each key by its caption
		private static void Press(Calculator calc, TextBox box, params string[] keys)
		{
			// the show button is only clicked while the keypad is hidden, because a second click
			// closes it
			if (!calc.Visible)
				ShowButton(box).PerformClick();
			foreach (string key in keys)
				calc.Controls.OfType<Button>().Single(b => b.Text == key).PerformClick();
		}

		/// <summary>
		/// the separator key's caption follows the current culture, for example "." or ","
		/// </summary>
		private static string Sep
		{
			get { return CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator; }
		}

		[Fact]
		public void ShowButtonOpensKeypadBelowTheBoxAndClosesIt()
		{
			TextBox box = AddBox(form, 10);
			TextBox other = AddBox(form, 60);
			Calculator calc = new Calculator(box);
			Calculator otherCalc = new Calculator(other);
			form.Show();

			Button show = ShowButton(box);
			Assert.Equal(Color.Orange, show.BackColor);
			Assert.Equal(box.Right + 3, show.Right);
			Assert.Equal(box.Bottom + 3, show.Bottom);
			Assert.Same(form, calc.Parent);
			Assert.False(calc.Visible);

			show.PerformClick();
			Assert.True(calc.Visible);
			// the keypad opens just below the box, within 40 pixels of its bottom edge
			Assert.True(calc.Top >= box.Bottom && calc.Top < box.Bottom + 40, "keypad at " + calc.Top);

			Press(otherCalc, other);
			Assert.True(otherCalc.Visible);
			Assert.False(calc.Visible);

			ShowButton(other).PerformClick();
			Assert.False(otherCalc.Visible);
		}

		[Fact]
		public void KeypadOpensAboveTheBoxNearTheScreenBottom()
		{
			TextBox box = AddBox(form, 230);
			Calculator calc = new Calculator(box);
			form.Show();

			Press(calc, box);
			Assert.True(calc.Bottom <= box.Top + 40, "keypad at " + calc.Top);
		}

		[Fact]
		public void KeysCalculateIntoTheBox()
		{
			TextBox box = AddBox(form, 10);
			Calculator calc = new Calculator(box);
			form.Show();

			// "12 + 3 =" gives 15
			Press(calc, box, "1", "2", "+", "3", "=");
			Assert.Equal("15", box.Text);

			// chained operators evaluate as they go
			Press(calc, box, "AC", "2", "+", "3", "*", "4");
			// the box shows the number being typed, 4, while the sum 2 + 3 waits; "=" then gives
			// (2 + 3) * 4 = 20, left to right rather than by precedence
			Assert.Equal("4", box.Text);
			Press(calc, box, "=");
			Assert.Equal("20", box.Text);

			Press(calc, box, "1", Sep, "5", "-", "4", "=");
			Assert.Equal((-2.5m).ToString(), box.Text);

			Press(calc, box, "9", "/", "AC");
			Assert.Equal("0", box.Text);

			// the separator starts the second number at 0
			Press(calc, box, "1", "2", "+", Sep, "5", "=");
			Assert.Equal(12.5m.ToString(), box.Text);

			// a zero divisor gives 0
			Press(calc, box, "9", "/", "0", "=");
			Assert.Equal("0", box.Text);
		}

		[Fact]
		public void PercentageAndDiscountPercentage()
		{
			TextBox box = AddBox(form, 10);
			Calculator calc = new Calculator(box);
			form.Show();

			// 200 * 10 % takes ten percent of the first number: 20
			Press(calc, box, "2", "0", "0", "*", "1", "0", "%");
			Assert.Equal(20m, decimal.Parse(box.Text));

			// ∆ gives the drop from 200 to 150 as a percentage of 200: 50 / 200 * 100 = 25
			Press(calc, box, "AC", "2", "0", "0", "∆", "1", "5", "0", "=");
			Assert.Equal(25.00m.ToString(), box.Text);

			// a base of 0 gives 0 instead of a division by zero
			Press(calc, box, "AC", "0", "∆", "5", "=");
			Assert.Equal("0", box.Text);
		}

		[Fact]
		public void DecimalPlacesRoundResultsToEven()
		{
			TextBox box = AddBox(form, 10);
			TextBox plain = AddBox(form, 120);
			Calculator calc = new Calculator(box, 2);
			Calculator plainCalc = new Calculator(plain);
			form.Show();

			Press(calc, box, "1", "/", "3", "=");
			Assert.Equal(0.33m.ToString(), box.Text);
			// 4.69 / 2 = 2.345, which rounds to the even 2.34, not 2.35
			Press(calc, box, "4", Sep, "6", "9", "/", "2", "=");
			Assert.Equal(2.34m.ToString(), box.Text);

			Press(plainCalc, plain, "1", "/", "3", "=");
			// with no places given, the result keeps decimal's full precision
			Assert.Equal((1m / 3m).ToString(), plain.Text);
		}

		[Fact]
		public void ClosingWithoutValidLicenceResetsTheBox()
		{
			TextBox box = AddBox(form, 10);
			Calculator calc = new Calculator(box);
			form.Show();

			Press(calc, box, "5");
			ShowButton(box).PerformClick();
			Assert.Equal("0", box.Text);

			// a key that is not a valid licence still resets the box on closing
			calc.Licence = "not-a-licence";
			Press(calc, box, "AC", "7");
			Assert.Equal("7", box.Text);
			ShowButton(box).PerformClick();
			Assert.Equal("0", box.Text);
		}

		[Fact]
		public void FocusOrAnotherTabHidesTheKeypad()
		{
			TextBox box = AddBox(form, 10);
			TabControl tabs = new TabControl();
			tabs.Location = new Point(0, 60);
			tabs.Size = new Size(240, 200);
			tabs.TabPages.Add(new TabPage("One"));
			tabs.TabPages.Add(new TabPage("Two"));
			form.Controls.Add(tabs);
			TextBox tabBox = AddBox(tabs.TabPages[0], 10);
			Calculator calc = new Calculator(box);
			Calculator tabCalc = new Calculator(tabBox);
			form.Show();
			// focus starts on the tabs, so the later box.Focus() is a real change of focus
			tabs.Focus();

			Press(calc, box);
			box.Focus();
			// lets the focus messages run before the check
			Application.DoEvents();
			Assert.False(calc.Visible);

			Press(tabCalc, tabBox);
			// a keypad for a box on a tab page belongs to the form, not to the page
			Assert.Same(form, tabCalc.Parent);
			tabs.SelectedIndex = 1;
			Assert.False(tabCalc.Visible);
		}
	}
}
