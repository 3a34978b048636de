/*
 * Lets ListView.Sort order rows by one column: Compare reads each row's cell text at that column,
 * passes both texts to the subclass's OnCompare, and flips the sign for a descending order.
 */
using System.Collections;
using System.Windows.Forms;

namespace BeldeNo.Windows.Forms
{
    // base of the column comparers: compares the ListViewItems' texts at one column in one order
    public abstract class BaseComparer : IComparer
    {
        private int m_Column;
        private SortOrder m_SortOrder;

        #region  Constructors 

        public BaseComparer(int Column, SortOrder SortOrder)
        {
            m_Column = Column;
            m_SortOrder = SortOrder;
        }

        #endregion

        #region  Column and SortOrder 

        public int Column
        {
            get { return m_Column; }
            set { m_Column = value; }
        }

        public SortOrder SortOrder
        {
            get { return m_SortOrder; }
            set { m_SortOrder = value; }
        }

        #endregion

        #region  Compare

        public int Compare(object x, object y)
        {
            // with no order every pair counts as equal
            if (m_SortOrder == SortOrder.None)
            {
                return 0;
            }

            int result = OnCompare(CellText(x), CellText(y));
            // e.g. OnCompare giving 1 for 5 against 3 gives 1 ascending and -1 descending
            return m_SortOrder == SortOrder.Ascending ? result : -result;
        }

        private string CellText(object item)
        {
            ListViewItem lvItem = (ListViewItem)item;
            // a row with fewer subitems than the column index compares as empty text
            return m_Column < lvItem.SubItems.Count ? lvItem.SubItems[m_Column].Text : string.Empty;
        }

        protected abstract int OnCompare(string xText, string yText);

        #endregion
    }
}
