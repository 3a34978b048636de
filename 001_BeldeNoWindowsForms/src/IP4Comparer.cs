/*
 * Orders cell text holding IPv4 addresses by their numeric octets rather than as plain strings, by
 * overriding OnCompare from BaseComparer. Both values are parsed into address bytes and compared
 * octet by octet from the first, so the first differing octet decides the result.
 */
using System.Net;
using System.Windows.Forms;

namespace BeldeNo.Windows.Forms
{
    public class IP4Comparer : BaseComparer
    {
        #region  Constructors 

        /// <summary>
        /// Chains to the two-argument constructor with SortOrder.None.
        /// </summary>
        public IP4Comparer(int Column) : this(Column, SortOrder.None)
        {
        }

        public IP4Comparer(int Column, SortOrder SortOrder) : base(Column, SortOrder)
        {
        }

        #endregion

        // compare two strings based on sort order

        #region  Compare

        protected override int OnCompare(string xText, string yText)
        {
            // IPAddress.Parse throws on text that is not an address, and only the first four bytes
            // are read below.
            byte[] xAddress = IPAddress.Parse(xText).GetAddressBytes();
            byte[] yAddress = IPAddress.Parse(yText).GetAddressBytes(); 

            if (xAddress[0] > yAddress[0])
            {
                return 1;
            }
            else if (xAddress[0] < yAddress[0])
            {
                return -1;
            }
            else if (xAddress[1] > yAddress[1])
            {
                return 1;
            }
            else if (xAddress[1] < yAddress[1])
            {
                return -1;
            }
            else if (xAddress[2] > yAddress[2])
            {
                return 1;
            }
            else if (xAddress[2] < yAddress[2])
            {
                return -1;
            }
            else if (xAddress[3] > yAddress[3])
            {
                return 1;
            }
            else if (xAddress[3] < yAddress[3])
            {
                return -1;
            }
            
            // Reached only when all four octets match.
            return 0;
        }

        #endregion
    }
}
