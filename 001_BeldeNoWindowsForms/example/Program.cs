/*
 * Fills a details ListView with three host rows, hands it a sort manager with one comparer per
 * column, then runs it in a form until the form closes.
 */
using System;
using System.Windows.Forms;
using BeldeNo.Windows.Forms;

namespace SortExample
{
    // a list of hosts that sorts on a click on any column header
    static class Program
    {
        [STAThread]
        static void Main()
        {
            ListView list = new ListView();
            list.View = View.Details;
            list.Dock = DockStyle.Fill;
            list.Columns.Add("IP", 120);
            list.Columns.Add("Port", 60);
            list.Columns.Add("Name", 120);
            list.Items.Add(new ListViewItem(new string[] { "10.0.0.2", "1080", "gamma" }));
            list.Items.Add(new ListViewItem(new string[] { "9.255.1.1", "25", "Alpha" }));
            list.Items.Add(new ListViewItem(new string[] { "10.0.0.10", "8080", "beta" }));
            // the manager needs no variable: its ColumnClick handler on the list holds it for as
            // long as the list lives
            new ListViewSortManager(list, new BaseComparer[] {
                new IP4Comparer(0), new NumericComparer(1), new TextComparer(2, true) });

            Form form = new Form();
            form.Text = "ListViewSortManager example";
            form.Controls.Add(list);
            Application.Run(form);
        }
    }
}
