/*
 * Compares cell text alphabetically for BaseComparer, with an optional case-insensitive mode held
 * in m_IgnoreCase. The (Column, IgnoreCase) constructor chains through (Column) and (Column,
 * SortOrder.None) down to the base, and only then sets the flag.
 */
using System;
using System.Windows.Forms;

namespace BeldeNo.Windows.Forms
{
    public class TextComparer : BaseComparer
    {
        private bool m_IgnoreCase;

        #region  Constructors 

        /// <summary>
        /// The chained constructors both reset the flag to false first, so the assignment here is
        /// what takes effect.
        /// </summary>
        public TextComparer(int Column, bool IgnoreCase) : this(Column)
        {
            this.IgnoreCase = IgnoreCase;
        }

        public TextComparer(int Column) : this(Column, SortOrder.None)
        {
            IgnoreCase = false;
        }

        public TextComparer(int Column, SortOrder SortOrder) : base(Column, SortOrder)
        {
            m_IgnoreCase = false;
        }

        #endregion

        #region  IgnoreCase 

        public bool IgnoreCase
        {
            get
            {
                return m_IgnoreCase;
            }

            set
            {
                m_IgnoreCase = value;
            }
        }

        #endregion

        // compare two strings based on sort order

        #region  Compare

        protected override int OnCompare(string xText, string yText)
        {
            // Null or empty text skips the case option; for example, "" against "a" gives a
            // negative result.
            if(string.IsNullOrEmpty(xText) || string.IsNullOrEmpty(yText))
            {
                return xText.CompareTo(yText);
            }

            // With IgnoreCase true, "apple" and "Apple" compare as 0.
            return string.Compare(xText, yText, IgnoreCase);
        }

        
        #endregion
    }
}
