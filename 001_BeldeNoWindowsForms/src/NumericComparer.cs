/*
 * Compares two column cells as decimal numbers parsed in the current culture.
 */
using System.Globalization;
using System.Windows.Forms;

namespace BeldeNo.Windows.Forms
{
    public class NumericComparer : BaseComparer
    {
        #region  Constructors 

        public NumericComparer(int Column) : this(Column, SortOrder.None)
        {
        }

        public NumericComparer(int Column, SortOrder SortOrder) : base(Column, SortOrder)
        {
        }

        #endregion

        // compare two strings as numbers

        #region  Compare

        protected override int OnCompare(string xText, string yText)
        {
            // so "25" sorts before "1080", unlike text order; text that isn't a number, including
            // a missing cell, makes Parse throw FormatException
            return decimal.Parse(xText, CultureInfo.CurrentCulture).CompareTo(decimal.Parse(yText, CultureInfo.CurrentCulture));
        }

        #endregion
    }
}
