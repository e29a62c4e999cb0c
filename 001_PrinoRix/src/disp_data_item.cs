using System;
using System.Runtime.InteropServices;

using DshEngClass;

namespace PrinoRix
{
    public class disp_data_item
    {
        /// <summary>
        /// Writes one item's values as a header line ("    &lt;format&gt;value : "), then the
        /// values sixteen to a line, then a blank line. format is a numeric item-format code and
        /// size is the count of elements, not bytes.
        /// </summary>
        public static void disp_item_data(IntPtr dptr, int format, int size)
        {
            string sout = "";
            // Every buffer holds size elements.
            byte[] bdata = new byte[size];
            Int16[] i2data = new Int16[size];
            UInt32[] ui4data = new UInt32[size];
            Int32[] i4data = new Int32[size];
            Int64[] i8data = new Int64[size];
            float[] r4data = new float[size];
            double[] r8data = new double[size];
            string fmrid = "";
            // Values start with a four-space indent; each wrapped line gets the same indent.
            string temp = "    ";

            int rc;
            int num = size;
            int fmr = format;
            switch (fmr)
            {
                case 8:
                    fmrid = "B";
                    Marshal.Copy(dptr, bdata, 0, size);
                    for (rc = 0; rc < num; rc++)
                    {
                        temp += bdata[rc].ToString();
                        temp += " ";
                        // Breaks after every sixteenth value, e.g. 20 values give one line of 16
                        // and one of 4.
                        if (((rc + 1) % 16) == 0) temp += "\r\n    ";
                    }
                    break;
                case 41:
                    fmrid = "U1";
                    Marshal.Copy(dptr, bdata, 0, size);
                    for (rc = 0; rc < num; rc++)
                    {
                        temp += bdata[rc].ToString();
                        temp += " ";
                        if (((rc + 1) % 16) == 0) temp += "\r\n    ";
                    }
                    break;
                case 25:
                    fmrid = "I1";
                    Marshal.Copy(dptr, bdata, 0, size);
                    for (rc = 0; rc < num; rc++)
                    {
                        temp += ((sbyte)bdata[rc]).ToString();
                        temp += " ";
                        if (((rc + 1) % 16) == 0) temp += "\r\n    ";
                    }
                    break;
                case 42:
                    fmrid = "U2";
                    // Marshal.Copy takes size as an element count, so a U2 item of 3 values reads
                    // 6 bytes.
                    Marshal.Copy(dptr, i2data, 0, size);
                    for (rc = 0; rc < num; rc++)
                    {
                        temp += ((UInt16)i2data[rc]).ToString();
                        temp += " ";
                        if (((rc + 1) % 16) == 0) temp += "\r\n    ";
                    }
                    break;
                case 26:
                    fmrid = "I2";
                    Marshal.Copy(dptr, i2data, 0, size);
                    for (rc = 0; rc < num; rc++)
                    {
                        temp += i2data[rc].ToString();
                        temp += " ";
                        if (((rc + 1) % 16) == 0) temp += "\r\n    ";
                    }
                    break;
                case 44:
                    fmrid = "U4";
                    Marshal.Copy(dptr, i4data, 0, size);
                    for (rc = 0; rc < num; rc++)
                    {
                        temp += ((UInt32)i4data[rc]).ToString();
                        temp += " ";
                        if (((rc + 1) % 16) == 0) temp += "\r\n    ";
                    }
                    break;
                case 28:
                    fmrid = "I4";
                    Marshal.Copy(dptr, i4data, 0, size);
                    for (rc = 0; rc < num; rc++)
                    {
                        temp += i4data[rc].ToString();
                        temp += " ";
                        if (((rc + 1) % 16) == 0) temp += "\r\n    ";
                    }
                    break;
                case 40:
                    fmrid = "U8";
                    Marshal.Copy(dptr, i8data, 0, size);
                    for (rc = 0; rc < num; rc++)
                    {
                        temp += ((UInt64)i8data[rc]).ToString();
                        temp += " ";
                        if (((rc + 1) % 16) == 0) temp += "\r\n    ";
                    }
                    break;
                case 24:
                    fmrid = "I8";
                    Marshal.Copy(dptr, i8data, 0, size);
                    for (rc = 0; rc < num; rc++)
                    {
                        temp += i8data[rc].ToString();
                        temp += " ";
                        if (((rc + 1) % 16) == 0) temp += "\r\n    ";
                    }
                    break;
                case 36:
                    fmrid = "F4";
                    Marshal.Copy(dptr, r4data, 0, size);
                    for (rc = 0; rc < num; rc++)
                    {
                        temp += r4data[rc].ToString();
                        temp += " ";
                        if (((rc + 1) % 16) == 0) temp += "\r\n    ";
                    }
                    break;
                case 32:
                    fmrid = "F8";
                    Marshal.Copy(dptr, r8data, 0, size);
                    for (rc = 0; rc < num; rc++)
                    {
                        temp += r8data[rc].ToString();
                        temp += " ";
                        if (((rc + 1) % 16) == 0) temp += "\r\n    ";
                    }
                    break;
                case 9:
                    fmrid = "BOOLEAN";
                    Marshal.Copy(dptr, bdata, 0, size);
                    for (rc = 0; rc < num; rc++)
                    {
                        temp += bdata[rc].ToString();
                        temp += " ";
                        if (((rc + 1) % 16) == 0) temp += "\r\n    ";
                    }
                    break;
                // An unknown format code prints an empty format name and only the indent as the
                // value.
                default:
                    break;
            }
            sout = "    " + fmrid.PadRight(10) + "value : ";
            OutLog(sout);
            OutLog(temp);
            OutLog("");
        }

        /// <summary>
        /// Each line gets a trailing newline before it goes to the main form's log.
        /// </summary>
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

    }
}
