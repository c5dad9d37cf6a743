using System.Windows.Forms;
using MilaBex.Controls.Keyboard;

namespace MilaBex.Controls.NumericKeyboard
{
    /// <summary>
    /// On-screen keypad for numbers. OK accepts only a number, within Minimum..Maximum when
    /// CheckBounds is set; the number is then in Value and written into the target control.
    /// </summary>
    public class FrmNumericKeyboard : FrmKeyboard
    {
        public FrmNumericKeyboard(Control target) : base(target, "789456123-0.", 3)
        {
        }

        public decimal Minimum { get; set; } = decimal.MinValue;

        public decimal Maximum { get; set; } = decimal.MaxValue;

        public bool CheckBounds { get; set; }

        public decimal Value { get; private set; }

        protected override bool Accept(string text)
        {
            if (!decimal.TryParse(text, out decimal value))
                return Reject(Icons.NumericKeyboard_Value_Required);
            if (CheckBounds && (value < Minimum || value > Maximum))
                return Reject(string.Format(Icons.NumericKeyboard_Value_Between, Minimum, Maximum));
            Value = value;
            return true;
        }

        private static bool Reject(string message)
        {
            new FrmMessageBox().Show(message, Icons.Dialog_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
            return false;
        }
    }
}
