namespace Welrera.Components.WindowsCEGUI
{
	using System;
	using System.Drawing;
	using System.Drawing.Text;
	using System.Collections;
	using System.Windows.Forms;

	#region kal_calc
	/// <summary>
	/// This shows a calculator panel that you can use to input values into a textbox.
	/// Just pass in the textbox into the constructor and the calculator will work with
	/// that textbox.
	/// Use Licence to set the licence key.
	/// </summary>
	public class Calculator: Panel
	{
	
		#region constants
		private const int m_TitleBarHeight = 24;
		private const int m_ButtonSize = 20;
		private const int m_PanelWidth = 112;
		private const int m_PanelHeight = 92;
		private const int m_DoubleHeight = 42;

		// there are 5 columns of buttons with gaps of 2 pixels between them
		private const int m_Col1Left = 2;
		private const int m_Col2Left = 2 + m_ButtonSize + 2;
		private const int m_Col3Left = 2 + 2*(m_ButtonSize + 2);
		private const int m_Col4Left = 2 + 3*(m_ButtonSize + 2);
		private const int m_Col5Left = 2 + 4*(m_ButtonSize + 2);

		// there are 4 rows ... 4 buttons with help gaps of 2 pixels between them
		private const int m_Row1Top = 2;
		private const int m_Row2Top = 2 + m_ButtonSize + 2;
		private const int m_Row3Top = 2 + 2*(m_ButtonSize + 2);
		private const int m_Row4Top = 2 + 3*(m_ButtonSize + 2);

		private const string kLic1 = "AXB23-AAS25";
		private const string kLic2 = "EWR4H-W23JP";
		#endregion

		#region member variables
		/// <summary>
		/// This list is shared by every instance so that opening one calculator can hide the
		/// others. An entry is removed when its calculator is disposed with its form.
		/// </summary>
		private static System.Collections.ArrayList m_Calculators = new ArrayList();
		private System.Windows.Forms.Button bDot;
		private System.Windows.Forms.Button bPlus;
		private System.Windows.Forms.Button bSub;
		private System.Windows.Forms.Button bMul;
		private System.Windows.Forms.Button bDiv;
		private System.Windows.Forms.Button bEqu;
		private System.Windows.Forms.Button bClr;
		private System.Windows.Forms.Button bPerc;
		private System.Windows.Forms.Button bDelta;
		private System.Windows.Forms.TextBox txtCalc;
		private Button[] b = new Button[10];
		private string m_DecimalSep = "";
		/// <summary>
		/// The value -1 means results are not rounded. This is readonly, so it can only be set in
		/// the constructors.
		/// </summary>
		private readonly int kDecimalPlaces = -1;
		private bool m_buttonsAdded = false;
		private string m_Licence = "";

		bool Integer;
		decimal Result;
		bool Ready = false;
		bool Complete = false;
		bool Second = false;
		bool Done = true;
		string Operator = "0";
		decimal CurrentValue;

		private Button m_btnShow;
		private Control m_Container;			// this it the parent to the text control.
		private Control m_TopContainer;			// this is the top of the parent chain.
        private System.Windows.Forms.TabPage m_ContainerTab;
		#endregion
		/// <summary>
		/// The chained constructor runs first and sets -1. This assignment then overrides it.
		/// </summary>
		public Calculator(System.Windows.Forms.TextBox textBox, int decimalPlaces):this(textBox)
		{
			kDecimalPlaces = decimalPlaces;
		}
		public Calculator(System.Windows.Forms.TextBox textBox)
		{
			try
			{
				kDecimalPlaces = -1;
				this.Visible = false;
				txtCalc = textBox;
                // set the textbox so numeric is right aligned with no scroll bars and only one line.
				txtCalc.TextAlign = HorizontalAlignment.Right;
				txtCalc.Multiline = true;
				txtCalc.ScrollBars = ScrollBars.None;
                txtCalc.TextChanged += new System.EventHandler(this.txtCalc_TextChanged);
                txtCalc.GotFocus += new System.EventHandler(this.txtCalc_GotFocus);

				// make the panel the right size
				this.Size = new System.Drawing.Size(m_PanelWidth, m_PanelHeight);
				if (txtCalc.Parent != null)
				{
                    m_Container = txtCalc.Parent;

					// add this to the highest in the hierarchial chain
					m_TopContainer = txtCalc.Parent;
				}

				// go through the hierarchial chain and add this calculator to the end
				while (m_TopContainer.Parent != null)
				{
                    if (m_TopContainer is TabPage)
                    {
                        m_ContainerTab = (TabPage)m_TopContainer;
                        ((TabControl) m_ContainerTab.Parent).SelectedIndexChanged += new System.EventHandler(Calculator_SelectedIndexChanged);
                    }
					m_TopContainer = m_TopContainer.Parent;
				}

				this.BackColor = System.Drawing.Color.LightGray;

				DisplayShowButton();
				// The panel is added at the top of the parent chain so it can draw over controls
				// outside the text box's own container.
				m_TopContainer.Controls.Add(this);

				// get the current culture to see what the decimal separator is
				m_DecimalSep = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator;

				// keep a list of the calculators that are available
				m_Calculators.Add(this);
			}
			catch (System.Exception ex)
			{
				MessageBox.Show("Erro: " + ex.Message);
			}
		}

        public string Licence
        {
            set
            {
                this.m_Licence = value;
            }
        }

        protected override void Dispose(bool disposing)
        {
            m_Calculators.Remove(this);
            base.Dispose(disposing);
        }

        private void HideAll()
        {
            foreach(Calculator cal in m_Calculators)
                cal.Hide();
        }

		private void Display()
		{
			// make sure all the other calculators are hidden
			HideAll();

			// don't add the first buttons until somebody wants them
			if (!m_buttonsAdded)
				addButtons(this);

			this.Top = txtCalc.Bottom;
			// Right-aligns the panel with the right edge of the text box.
			this.Left = txtCalc.Left + txtCalc.Width - this.Width;

			// Place the calculator relative to the textbox parent
			// top
			this.Location = m_Container.PointToScreen(this.Location);

            // the location is relative to the parent
            // Converts the screen position back so it is relative to the top container.
            this.Top -= m_TopContainer.Location.Y;

			// if display is too close to the bottom of the screen, then display above the textbox
			Point below = m_Container.PointToScreen(new Point(0, this.Bottom));
			// The calculator is moved above the text box when it would pass the working area
			// height plus the title bar height.
			if (below.Y > Screen.PrimaryScreen.WorkingArea.Height + m_TitleBarHeight)
				this.Top -= (this.Height + txtCalc.Height);

			// if left is off the screen bring it back
			if (this.Left < 0)
				this.Left = 0;
			this.Visible = true;

            // bring this to the front of the window
            this.BringToFront();

			// get the current value to use with other keys
			try
			{
                // Only a number is kept. Any other text resets the box to 0.
                if (txtCalc.Text.Trim() != "" && IsNumeric(txtCalc.Text.Trim()))
                    CurrentValue = Decimal.Parse(txtCalc.Text);
                else
                {
                    txtCalc.Text = "0";
                    CurrentValue = 0;
                }
			}
			catch
			{
				txtCalc.Text = "0";
				CurrentValue = 0;
			}
		}

        private bool IsNumeric(string value)
        {
            // An empty string passes this check, so callers test for empty text first.
            bool valid = true;

            // we use it this way because there might be more than 1 decimal in it. The parsing methods
            // can't take that into consideration
            foreach (char ch in value.ToCharArray())
                if (!Char.IsDigit(ch) && ch != m_DecimalSep[0] && ch != '-')
                {
                    valid = false;
                    break;
                }

            return valid;
        }

        private void Hide()
        {
            this.Visible = false;
            base.Hide();

            // if the licence is not valid, then set the value in the text control to 0
            if (!LicenceIsValid())
                txtCalc.Text = "0";
        }

		private bool LicenceIsValid()
		{
			bool valid = false;

            char[] lic2 = kLic2.ToCharArray();
            // All 11 characters are reversed. The expected key is kLic1, a dash, then the reversed
            // kLic2.
            Array.Reverse(lic2, 0, 11);
            System.Text.StringBuilder sbLic = new System.Text.StringBuilder(20);
            sbLic.Append(kLic1).Append("-").Append(lic2);
		    string calc = sbLic.ToString();
			valid = calc == this.m_Licence;

			return valid;
		}

		private void DisplayShowButton()
		{
			const int kShowButtonOffsetH = 3;

			// display the show button in the bottom right corner of the text box
			m_btnShow = new System.Windows.Forms.Button();

			m_btnShow.Text = "=";
			// A 6pt font lets the "=" fit on an 8 by 8 button.
			m_btnShow.Font = new	System.Drawing.Font(m_btnShow.Font.Name,6f,m_btnShow.Font.Style);
			m_btnShow.Size = new System.Drawing.Size(8,8);
			// The offset of 3 makes the button stick out past the text box's bottom right corner.
			m_btnShow.Top = txtCalc.Bottom - m_btnShow.Height + kShowButtonOffsetH;
			m_btnShow.Left = txtCalc.Left + txtCalc.Width - m_btnShow.Width + kShowButtonOffsetH;
			m_btnShow.Visible = true;
			m_btnShow.BackColor = System.Drawing.Color.Orange;
			m_btnShow.Click += new EventHandler(this.m_btnShow_Click); 

			// add the show button to the container before bringing it to the front
			m_Container.Controls.Add(m_btnShow);
			m_btnShow.BringToFront();
		}
		
		private void addButtons(System.Windows.Forms.Panel p)
		{
			int i;

			// add the button controls and their attributes
			for (i = 0;i <= 9;i++)
			{
				this.b[i] = new System.Windows.Forms.Button();
				this.b[i].Text = Convert.ToString(i);
				this.b[i].Size = new System.Drawing.Size(m_ButtonSize,m_ButtonSize);
				this.b[i].BackColor = System.Drawing.Color.White;
				this.b[i].Click += new System.EventHandler(this.btn_clk); 
				p.Controls.Add(this.b[i]);
			}
			
			// locate the number buttons
			this.b[0].Location = new System.Drawing.Point(m_Col1Left, m_Row4Top);
			this.b[1].Location = new System.Drawing.Point(m_Col1Left, m_Row3Top);
			this.b[4].Location = new System.Drawing.Point(m_Col1Left, m_Row2Top);
			this.b[7].Location = new System.Drawing.Point(m_Col1Left, m_Row1Top);
			this.b[2].Location = new System.Drawing.Point(m_Col2Left, m_Row3Top);
			this.b[5].Location = new System.Drawing.Point(m_Col2Left, m_Row2Top);
			this.b[8].Location = new System.Drawing.Point(m_Col2Left, m_Row1Top);
			this.b[3].Location = new System.Drawing.Point(m_Col3Left, m_Row3Top);
			this.b[6].Location = new System.Drawing.Point(m_Col3Left, m_Row2Top);
			this.b[9].Location = new System.Drawing.Point(m_Col3Left, m_Row1Top);

            // decimal point
			bDot = new System.Windows.Forms.Button();
			bDot.Size = new System.Drawing.Size(m_ButtonSize,m_ButtonSize);
			bDot.Location = new System.Drawing.Point(m_Col2Left, m_Row4Top);
			bDot.BackColor = System.Drawing.Color.White;
			bDot.Text = m_DecimalSep; // locale independent number
			bDot.Click += new System.EventHandler(this.btn_clk);

			bPlus = new System.Windows.Forms.Button();
			bPlus.Size = new System.Drawing.Size(m_ButtonSize,m_ButtonSize);
			bPlus.Location = new System.Drawing.Point(m_Col4Left, m_Row4Top);
			bPlus.BackColor = System.Drawing.Color.White;
			bPlus.Text	= "+";
			bPlus.Click += new System.EventHandler(this.btn_Oper);

			bSub = new System.Windows.Forms.Button();
			bSub.Size = new System.Drawing.Size(m_ButtonSize,m_ButtonSize);
			bSub.Location = new System.Drawing.Point(m_Col4Left, m_Row3Top);
			bSub.BackColor = System.Drawing.Color.White;
			bSub.Text	= "-";
			bSub.Click += new System.EventHandler(this.btn_Oper);

			bMul = new System.Windows.Forms.Button();
			bMul.Size = new System.Drawing.Size(m_ButtonSize,m_ButtonSize);
			bMul.Location	= new System.Drawing.Point(m_Col4Left, m_Row2Top);
			bMul.BackColor	= System.Drawing.Color.White;
			bMul.Text	= "*";
			bMul.Click += new System.EventHandler(this.btn_Oper);

			bDiv = new System.Windows.Forms.Button();
			bDiv.Size = new System.Drawing.Size(m_ButtonSize,m_ButtonSize);
			bDiv.Location = new System.Drawing.Point(m_Col4Left, m_Row1Top);
			bDiv.BackColor = System.Drawing.Color.White;
			bDiv.Text	= "/";
			bDiv.Click += new System.EventHandler(this.btn_Oper);

			bEqu = new System.Windows.Forms.Button();
			bEqu.Size = new System.Drawing.Size(m_ButtonSize,m_ButtonSize);
			bEqu.Location	= new System.Drawing.Point(m_Col3Left, m_Row4Top);
			bEqu.BackColor	= System.Drawing.Color.White;
			bEqu.Text	= "=";
			bEqu.Click += new System.EventHandler(this.btn_equ);

			bClr = new System.Windows.Forms.Button();
			bClr.Size = new System.Drawing.Size(m_ButtonSize,m_DoubleHeight);
			bClr.Location = new System.Drawing.Point(m_Col5Left, m_Row1Top);
			bClr.BackColor = System.Drawing.Color.Orange;
			bClr.Text	= "AC";
			bClr.Click += new System.EventHandler(this.btn_clr);

			bPerc = new System.Windows.Forms.Button();
			bPerc.Size = new System.Drawing.Size(m_ButtonSize,m_ButtonSize);
			bPerc.Location = new System.Drawing.Point(m_Col5Left, m_Row3Top);
			bPerc.BackColor = System.Drawing.Color.White;
			bPerc.Text	= "%";
			bPerc.Click += new System.EventHandler(this.btn_Oper);
			
			bDelta = new System.Windows.Forms.Button();
			bDelta.Size = new System.Drawing.Size(m_ButtonSize,m_ButtonSize);
			bDelta.Location = new System.Drawing.Point(m_Col5Left, m_Row4Top);
			bDelta.BackColor = System.Drawing.Color.White;
			bDelta.Text	= "∆";
			bDelta.Click += new System.EventHandler(this.btn_Oper);
			
			// add the controls to the panel
			p.Controls.Add(bDot);
			p.Controls.Add(bPlus);
			p.Controls.Add(bSub);
			p.Controls.Add(bMul);
			p.Controls.Add(bDiv);
			p.Controls.Add(bEqu);
			p.Controls.Add(bClr);
			p.Controls.Add(bPerc);
			p.Controls.Add(bDelta);
			

			// The keypad is built only once, on first display.
			m_buttonsAdded = true;
		}
		
		private void btn_clk(System.Object obj, System.EventArgs ea)
		{
			Button bObj = (Button)obj;
			ClickButton(bObj.Text);
		}
		private void btn_Oper(System.Object obj, System.EventArgs ea)
		{
			Button bObj = (Button)obj;
			ClickButton(bObj.Text);
		}
		private void btn_clr(System.Object obj, System.EventArgs ea)
		{
			Button bObj = (Button)obj;
			ClickButton(bObj.Text);
		}
		private void btn_equ(System.Object obj, System.EventArgs ea)
		{
			Button bObj = (Button)obj;
			ClickButton(bObj.Text);
		}
		private void m_btnShow_Click(System.Object sender, System.EventArgs e)
		{
            // invert the visibility of the calculator if hide or display
		    if (this.Visible)
                Hide();
            else 
                Display();
		}

		private void txtCalc_TextChanged(object sender, System.EventArgs e)
		{
		
		}
		
		// clear all values but show the value in the text box
		private void Reset(string Value)
		{
			// set the text field to the passed in value
			txtCalc.Text	= Value;

			// now initialise all the other values to zero
			Result = 0;
			Operator = "0";
			Second = false;
			Ready = false;
			Done = true;
			Complete = false;
		}
		private void SetValue(string NewValue)
		{				
			Integer = true;
				
			// The first digit after an operator or a finished result replaces the text. Later
			// digits are appended to it.
			if (Second || Done)
			{
				Second = false;
				Done = false;
				txtCalc.Text = NewValue;
			}
			
			// determine whether this is an integer or to-be floating point ... ie
			// it has a decimal point
			string sInt = txtCalc.Text;
			for (int i = 0;i < sInt.Length;i++)
			{
				// This relies on the separator being at least one character long. It is read from
				// the current culture in the constructor.
				if (sInt[i] == m_DecimalSep[0])
					Integer = false;
			}
		}
		private void ClickButton(string Caption)
		{
			// get the current value from the text box
			if (txtCalc.Text != "")
				CurrentValue = Decimal.Parse(txtCalc.Text);
			else
				CurrentValue = 0;

			if (Caption == m_DecimalSep)
			{
				SetValue("0");

				if (Integer)
				{
					string sInt = txtCalc.Text;
					// If the value already holds a separator, the text is restarted at "0" so only
					// one separator ends up in it.
					if (sInt.IndexOf(m_DecimalSep) >= 0)
						sInt = "0";
					txtCalc.Text = sInt + m_DecimalSep;
					Complete = false;
				}
			}

			// determine if the character is a numberic digit 0-9
			if (Caption.Length == 1)
			{
				// GetNumericValue gives -1 for characters that are not numeric, so operator
				// captions fail this test. Multi-character captions such as "AC" never reach it.
				if (char.GetNumericValue(Caption[0]) >= char.GetNumericValue('0') && 
					char.GetNumericValue(Caption[0]) <= char.GetNumericValue('9'))
				{
					SetValue("");
					txtCalc.Text += Caption;
					CurrentValue = Decimal.Parse(txtCalc.Text);
					Complete = true;
				}
			} // -- end of if

			// pi
			if (Caption == "pi")
			{
				CurrentValue = Convert.ToDecimal(Math.PI);
				txtCalc.Text = CurrentValue.ToString();
				Complete = true;
			}

			if (Caption == "e")
			{
				CurrentValue = Convert.ToDecimal(Math.E);
				txtCalc.Text = CurrentValue.ToString();
				Complete = true;
			}

			// see if an operator was hit
			if (Caption == "-" || Caption == "+" || Caption == "/" || Caption == "*"
				|| Caption == "^" || Caption == "∆" || Caption == "%" )
			{
				// Pressing a second operator before any digit only replaces the pending operator.
				// Nothing is evaluated.
				if (Second)
				{ Operator = Caption; }
				else
				{
					if (!Ready)
					{
						Operator	= Caption;
						Result	= CurrentValue;
						Ready	= true;
					}
					else
					{
						// A pending "^" is never evaluated. The operator is replaced and the old
						// Result is shown again.
						if (Operator != "^")
						{
							if (Caption == "∆")
							{
								// discount percentage. evaluate result from CurrentValue
								Result = Decimal.Parse(eval(Result, "∆", CurrentValue));
							}
							else if (Caption == "%")
							{
								// percentage. apply the previous operator to the percentage of the current value
								Result = Decimal.Parse(eval(Result, Operator, CurrentValue/100));
								// Clearing Ready means the next operator starts a new accumulation
								// from the value shown, rather than chaining onto this result.
								Ready = false;
							}
							else
								// evaluate result with CurrentValue on the evaluation that Result and CurrentValue
								// are using the previous Operator
								Result = Decimal.Parse(eval(Result, Operator, CurrentValue));
						}
							
						Operator = Caption;

						// Display result
						txtCalc.Text	= Result.ToString();
					}
					Complete = false;
					Second = true;
				}
			} // -- end of if

			// 1/x
			if (Caption == "1/x")
			{
				Result = 1/CurrentValue;
				Reset(Result.ToString());
			}

			// =
			if (Caption == "=")
			{
				if (Complete)
				{
					// "=" does nothing unless a digit was entered after the operator and an
					// operator is pending. This stops a repeated "=" from re-applying the last
					// operation.
					if (Operator != "0")
					{
						if (Operator != "^")
						{
							// Evaluate results so far
							Reset( eval(Result, Operator, CurrentValue) );
						}
					}
				}
			} // -- end of if

			// AC
			if (Caption == "AC")
			{
				Reset("0");
			} // -- end of if

			// set zero to the same as the decimal separator if the separation gets lost
			if (txtCalc.Text == m_DecimalSep)
				txtCalc.Text = "0" + m_DecimalSep;
		}
		
		// this will evaluate the equation and round the result if decimal places are set
		private string eval(decimal dblAcc, string strOper, decimal dblSec)
		{
			string rslt;
		
			switch(strOper)
			{
				case "+":
					dblAcc = dblAcc + dblSec;
					break;
				case "-":
					dblAcc = dblAcc - dblSec;
					break;
				case "*":
					dblAcc = dblAcc * dblSec;
					break;
				case "/":
					// a zero divisor gives 0, as AC would
					dblAcc = dblSec == 0 ? 0 : dblAcc / dblSec;
					break;
				case "∆":
					// Discount percentage is the drop from the first value to the second, as a
					// percentage of the first. For example, 200 then 150 gives (1 - 150/200) * 100
					// = 25. A first value of 0 gives 0.
					dblAcc = dblAcc == 0 ? 0 : (1 - dblSec/dblAcc) * 100;
					break;
			}
		
			// change the result into a string
			rslt = dblAcc.ToString();
			// A negative setting means no rounding. decimal.Round rounds halves to the even digit,
			// so 2.345 at 2 places becomes 2.34.
			if (this.kDecimalPlaces >= 0)
				rslt = decimal.Round(dblAcc, this.kDecimalPlaces).ToString();
			return rslt;
		}

		private void txtCalc_GotFocus(object sender, System.EventArgs e)
		{
			// Focusing the text box closes every open calculator.
			HideAll();
		}

        /// <summary>
        /// If the tab is change, the calculator should be hidden
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Calculator_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            TabControl tabControl = (TabControl)m_ContainerTab.Parent;
            // The calculator hides only when a tab other than its own is selected.
            if (tabControl.SelectedIndex != tabControl.TabPages.IndexOf(m_ContainerTab))
                Hide();
        }
    }
    #endregion
}
