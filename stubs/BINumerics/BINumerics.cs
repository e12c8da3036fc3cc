// STAND-IN for the third-party numeric text box control BINumerics.BINumerics, which is not on this
// machine. It holds only the properties the designers set (frmPersonnelDetails of MelleTo and BeldeBex):
// AllowBlank, DecimalPlaces, MaxValue, MinValue, ThousandSeparator, plus TextBox's own. It accepts
// only a number within MinValue..MaxValue: keys other than digits, the decimal and group
// separators and (when MinValue < 0) a minus sign are refused, and on validation a text that is
// not such a number keeps the focus; a valid one is shown with DecimalPlaces decimals (and group
// separators when ThousandSeparator is set). A blank text is allowed only when AllowBlank is set.
using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;

namespace BINumerics
{
    public class BINumerics : TextBox
    {
        public BINumerics()
        {
            MinValue = decimal.MinValue;
            MaxValue = decimal.MaxValue;
            AllowBlank = true;
        }

        public bool AllowBlank { get; set; }
        public int DecimalPlaces { get; set; }
        public decimal MaxValue { get; set; }
        public decimal MinValue { get; set; }
        public bool ThousandSeparator { get; set; }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            NumberFormatInfo nf = CultureInfo.CurrentCulture.NumberFormat;
            string k = e.KeyChar.ToString();
            bool ok = char.IsControl(e.KeyChar) || char.IsDigit(e.KeyChar)
                || (DecimalPlaces > 0 && k == nf.NumberDecimalSeparator)
                || (ThousandSeparator && k == nf.NumberGroupSeparator)
                || (MinValue < 0 && k == nf.NegativeSign);
            if (!ok) e.Handled = true;
            base.OnKeyPress(e);
        }

        protected override void OnValidating(CancelEventArgs e)
        {
            string text = Text.Trim();
            if (text.Length == 0)
            {
                if (!AllowBlank) e.Cancel = true;
            }
            else
            {
                decimal value;
                if (decimal.TryParse(text, NumberStyles.Number, CultureInfo.CurrentCulture, out value)
                    && value >= MinValue && value <= MaxValue)
                    Text = value.ToString((ThousandSeparator ? "N" : "F") + DecimalPlaces, CultureInfo.CurrentCulture);
                else
                    e.Cancel = true;
            }
            base.OnValidating(e);
        }
    }
}
