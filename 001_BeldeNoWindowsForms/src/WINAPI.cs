using System;
using System.Runtime.InteropServices;

namespace BeldeNo.Windows.Forms
{
    // put all IMPORT statements and CONSTANTS here
    public class WINAPI
    {

        #region  SendMessage() 

        // Lowlevel WIndows Operations
        [DllImport("user32", EntryPoint = "SendMessage")]
        internal static extern IntPtr SendMessage(IntPtr Handle, int msg, IntPtr wParam, IntPtr lParam);
        /// <summary>
        /// This overload uses the ANSI entry point, so the header item text is passed as
        /// single-byte characters.
        /// </summary>
        [DllImport("user32", EntryPoint = "SendMessageA")]
        internal static extern IntPtr SendMessage(IntPtr Handle, int msg, IntPtr wParam, ref HDITEM lParam);

        #endregion

        #region  Const ListView 

        // ListView Interactions
        internal const int LVM_FIRST = 0x1000;
        /// <summary>
        /// Returns the handle of the list view's header control, which the HDM_ messages below are
        /// then sent to.
        /// </summary>
        internal const int LVM_GETHEADER = (LVM_FIRST + 31);


        // ListViewHeader Interaction
        internal const int HDM_FIRST = 0x1200;
        internal const int HDM_SETIMAGELIST = (HDM_FIRST + 0x8);
        internal const int HDM_GETIMAGELIST = (HDM_FIRST + 0x9);
        /// <summary>
        /// HDM_GETITEM and HDM_SETITEM pass an HDITEM whose mask selects the members to read or
        /// write.
        /// </summary>
        internal const int HDM_GETITEM = (HDM_FIRST + 0xB);
        internal const int HDM_SETITEM = (HDM_FIRST + 0xC);

        #endregion

        #region  Const Header

        // Masks

        internal const int HDI_WIDTH = 0x1;

        /// <summary>
        /// Shares the width bit because cxy holds either the width or the height.
        /// </summary>
        internal const int HDI_HEIGHT = HDI_WIDTH;

        internal const int HDI_TEXT = 0x2;

        internal const int HDI_FORMAT = 0x4;

        internal const int HDI_LPARAM = 0x8;

        internal const int HDI_BITMAP = 0x10;

        internal const int HDI_IMAGE = 0x20;

        internal const int HDI_DI_SETITEM = 0x40;

        internal const int HDI_ORDER = 0x80;

        internal const int HDI_FILTER = 0x0100;

        // Text Format

        internal const int HDF_LEFT = 0;

        internal const int HDF_RIGHT = 1;

        internal const int HDF_CENTER = 2;

        /// <summary>
        /// Masks the two low bits that hold the LEFT, RIGHT or CENTER alignment value.
        /// </summary>
        internal const int HDF_JUSTIFYMASK = 0x03;

        internal const int HDF_RTLREADING = 4;

        internal const int HDF_OWNERDRAW = 32768;

        // internal content format flags

        internal const int HDF_STRING = 16384;

        internal const int HDF_BITMAP = 8192;

        internal const int HDF_BITMAP_ON_RIGHT = 4096;

        internal const int HDF_IMAGE = 2048;

        // Sort Order
        internal const int HDF_SORTUP = 1024;

        internal const int HDF_SORTDOWN = 512;

        #endregion

        #region  HDITEM 

        // structure to define header
        internal struct HDITEM
        {
            // which members are valid
            public int mask;

            // width unless HDI_FORMAT
            public int cxy;

            /// <summary>
            /// Marshalled as a platform-dependent string pointer, so the text must be released or
            /// kept alive by the marshaller across the call.
            /// </summary>
            [MarshalAs(UnmanagedType.LPTStr)]
            public string pszText;

            // must be null unless HDF_OWNERDRAW
            public IntPtr hbm;

            // size of text string
            public int cchTextMax;

            // HDF_: LEFT, RIGHT, CENTER, JUSTIFYMASK, RTLREADING, OWNERDRAW,  
            // internal content type (USTRING, BITMAP, BITMAP_ON_RIGHT, IMAGE)  
            // About Sorting order (up or down)
            public int fmt;

            // index to the associated subitem
            public int iSubItem;

            // image index [needs COMCTL32.DLL version 4.7] 
            // could be an index in the ImageList or an Index, depending on Message called 
            public int iImage;

            // column order [needs COMCTL32.DLL version 4.71]
            public int iOrder;
        }

        #endregion
    }
}
