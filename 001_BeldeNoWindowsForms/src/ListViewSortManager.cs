/*
 * Hooks a ListView's ColumnClick so a header click sorts the rows with that column's comparer. The
 * handler picks the comparer's order, installs it as the list's sorter, sorts, then sets the
 * header arrows through Win32 messages to match. Between clicks only the last sorted column is
 * kept.
 */
using System;
using System.Windows.Forms;

namespace BeldeNo.Windows.Forms
{
    // sorts a ListView on a column click, with one comparer per column
    public class ListViewSortManager
    {
        private ListView m_ListView;
        private BaseComparer[] m_Comparers;
        /// <summary>
        /// -1 until the first sort, so the first click on any column sorts ascending
        /// </summary>
        private int m_Column = -1;

        #region  Constructors 

        public ListViewSortManager(ListView ListView, BaseComparer[] Comparers)
        {
            m_ListView = ListView;
            m_Comparers = Comparers;
            m_ListView.ColumnClick += new ColumnClickEventHandler(OnColumnClick);
        }

        #endregion

        #region  Sort 

        private void OnColumnClick(object sender, ColumnClickEventArgs e)
        {
            // columns past the array or with a null comparer ignore clicks and leave rows and
            // arrows as they are
            if (e.Column >= m_Comparers.Length || m_Comparers[e.Column] == null)
            {
                return;
            }

            BaseComparer comparer = m_Comparers[e.Column];
            // a repeated click on the same column flips ascending to descending and the next one
            // back; another column always starts ascending, whatever order its comparer held
            if (e.Column == m_Column && comparer.SortOrder == SortOrder.Ascending)
            {
                comparer.SortOrder = SortOrder.Descending;
            }
            else
            {
                comparer.SortOrder = SortOrder.Ascending;
            }

            m_Column = e.Column;
            m_ListView.ListViewItemSorter = comparer;
            m_ListView.Sort();
            ShowHeaderIcon(e.Column, comparer.SortOrder);
        }

        #endregion

        #region  Header arrow 

        private void ShowHeaderIcon(int Column, SortOrder SortOrder)
        {
            try
            {
                IntPtr header = WINAPI.SendMessage(m_ListView.Handle, WINAPI.LVM_GETHEADER, IntPtr.Zero, IntPtr.Zero);
                for (int i = 0; i < m_ListView.Columns.Count; i++)
                {
                    WINAPI.HDITEM item = new WINAPI.HDITEM();
                    item.mask = WINAPI.HDI_FORMAT;
                    WINAPI.SendMessage(header, WINAPI.HDM_GETITEM, new IntPtr(i), ref item);
                    // clears both arrow flags on every column but keeps its other format bits, so
                    // only the clicked column gets an arrow
                    item.fmt &= ~(WINAPI.HDF_SORTUP | WINAPI.HDF_SORTDOWN);
                    if (i == Column && SortOrder == SortOrder.Ascending)
                    {
                        item.fmt |= WINAPI.HDF_SORTUP;
                    }
                    else if (i == Column && SortOrder == SortOrder.Descending)
                    {
                        item.fmt |= WINAPI.HDF_SORTDOWN;
                    }
                    WINAPI.SendMessage(header, WINAPI.HDM_SETITEM, new IntPtr(i), ref item);
                }
            }
            catch (DllNotFoundException)
            {
                // no user32 (Mono): the list is sorted without the arrow
            }
            catch (EntryPointNotFoundException)
            {
            }
        }

        #endregion
    }
}
