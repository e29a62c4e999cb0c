/*
 * Turns a native buffer of item values into text by a numeric format code and writes it to the
 * main form's log. disp_item_data copies size elements from dptr into a managed array of the
 * matching type, converts each element to a string, and builds one indented block. The header, the
 * value block and a blank line then go through OutLog, which forwards each to formMain.fm. No
 * state is kept between calls.
 */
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
            // Every buffer holds size elements.
            byte[] bdata = new byte[size];
            // A negative size throws OverflowException at these allocations, so nothing is logged.
            // A size of zero gives empty arrays, so only the indent is printed as the value.
            Int16[] i2data = new Int16[size];
            UInt32[] ui4data = new UInt32[size];
            Int32[] i4data = new Int32[size];
            Int64[] i8data = new Int64[size];
            float[] r4data = new float[size];
            double[] r8data = new double[size];
            string fmrid = "";
            // Values start with a four-space indent; each wrapped line gets the same indent.
            string values = "    ";

            // rc is the shared loop counter for every case. Only one case runs per call.
            int rc;
            switch (format)
            {
                // Code 8 is labelled B and prints each byte unsigned, 0 to 255, the same way U1
                // does.
                case 8:
                    fmrid = "B";
                    Marshal.Copy(dptr, bdata, 0, size);
                    for (rc = 0; rc < size; rc++)
                    {
                        values += bdata[rc].ToString();
                        values += " ";
                        // Breaks after every sixteenth value, e.g. 20 values give one line of 16
                        // and one of 4.
                        if (((rc + 1) % 16) == 0) values += "\r\n    ";
                    }
                    break;
                // The DV constants come from DshEngClass. A case label cannot repeat a value, so
                // none of them may equal 8.
                case DV.U1:
                    fmrid = "U1";
                    Marshal.Copy(dptr, bdata, 0, size);
                    for (rc = 0; rc < size; rc++)
                    {
                        values += bdata[rc].ToString();
                        values += " ";
                        if (((rc + 1) % 16) == 0) values += "\r\n    ";
                    }
                    break;
                case DV.I1:
                    fmrid = "I1";
                    Marshal.Copy(dptr, bdata, 0, size);
                    for (rc = 0; rc < size; rc++)
                    {
                        // Casting to sbyte reinterprets the raw byte, so a stored 255 prints as
                        // -1.
                        values += ((sbyte)bdata[rc]).ToString();
                        values += " ";
                        if (((rc + 1) % 16) == 0) values += "\r\n    ";
                    }
                    break;
                case DV.U2:
                    fmrid = "U2";
                    // Marshal.Copy takes size as an element count, so a U2 item of 3 values reads
                    // 6 bytes.
                    Marshal.Copy(dptr, i2data, 0, size);
                    for (rc = 0; rc < size; rc++)
                    {
                        // The buffer is signed Int16. The unchecked cast to UInt16 reinterprets
                        // the bits, so a stored -1 prints as 65535.
                        values += ((UInt16)i2data[rc]).ToString();
                        values += " ";
                        if (((rc + 1) % 16) == 0) values += "\r\n    ";
                    }
                    break;
                case DV.I2:
                    fmrid = "I2";
                    Marshal.Copy(dptr, i2data, 0, size);
                    for (rc = 0; rc < size; rc++)
                    {
                        values += i2data[rc].ToString();
                        values += " ";
                        if (((rc + 1) % 16) == 0) values += "\r\n    ";
                    }
                    break;
                case DV.U4:
                    fmrid = "U4";
                    // U4 reads into the signed Int32 buffer, and the cast restores the unsigned
                    // value: -1 prints as 4294967295.
                    Marshal.Copy(dptr, i4data, 0, size);
                    for (rc = 0; rc < size; rc++)
                    {
                        values += ((UInt32)i4data[rc]).ToString();
                        values += " ";
                        if (((rc + 1) % 16) == 0) values += "\r\n    ";
                    }
                    break;
                case DV.I4:
                    fmrid = "I4";
                    Marshal.Copy(dptr, i4data, 0, size);
                    for (rc = 0; rc < size; rc++)
                    {
                        values += i4data[rc].ToString();
                        values += " ";
                        if (((rc + 1) % 16) == 0) values += "\r\n    ";
                    }
                    break;
                case DV.U8:
                    fmrid = "U8";
                    Marshal.Copy(dptr, i8data, 0, size);
                    for (rc = 0; rc < size; rc++)
                    {
                        // The same reinterpretation applies here: an Int64 of -1 prints as
                        // 18446744073709551615.
                        values += ((UInt64)i8data[rc]).ToString();
                        values += " ";
                        if (((rc + 1) % 16) == 0) values += "\r\n    ";
                    }
                    break;
                case DV.I8:
                    fmrid = "I8";
                    Marshal.Copy(dptr, i8data, 0, size);
                    for (rc = 0; rc < size; rc++)
                    {
                        values += i8data[rc].ToString();
                        values += " ";
                        if (((rc + 1) % 16) == 0) values += "\r\n    ";
                    }
                    break;
                case DV.F4:
                    fmrid = "F4";
                    Marshal.Copy(dptr, r4data, 0, size);
                    for (rc = 0; rc < size; rc++)
                    {
                        // float.ToString uses the current culture, so the decimal separator can be
                        // a comma.
                        values += r4data[rc].ToString();
                        values += " ";
                        if (((rc + 1) % 16) == 0) values += "\r\n    ";
                    }
                    break;
                case DV.F8:
                    fmrid = "F8";
                    Marshal.Copy(dptr, r8data, 0, size);
                    for (rc = 0; rc < size; rc++)
                    {
                        // As with F4, the current culture sets the decimal separator.
                        values += r8data[rc].ToString();
                        values += " ";
                        if (((rc + 1) % 16) == 0) values += "\r\n    ";
                    }
                    break;
                case DV.BO:
                    fmrid = "BOOLEAN";
                    // BOOLEAN prints each raw byte as a number, such as 0 or 1, not as True or
                    // False.
                    Marshal.Copy(dptr, bdata, 0, size);
                    for (rc = 0; rc < size; rc++)
                    {
                        values += bdata[rc].ToString();
                        values += " ";
                        if (((rc + 1) % 16) == 0) values += "\r\n    ";
                    }
                    break;
                // An unknown format code prints an empty format name and only the indent as the
                // value.
                default:
                    break;
            }
            // The format name is padded to ten characters, so U1 gives "    U1        value : ".
            OutLog("    " + fmrid.PadRight(10) + "value : ");
            // Every value is followed by a space. When size is a multiple of 16, the block ends
            // with an extra line that holds only the indent.
            OutLog(values);
            // The blank line separates this item from the next output in the log.
            OutLog("");
        }

        /// <summary>
        /// Each line gets a trailing newline before it goes to the main form's log.
        /// </summary>
        private static void OutLog(string str)
        {
            // formMain.fm must already be set before any display method runs, because every line
            // goes through it.
            formMain.fm.OutLog(str + "\n");
        }

    }
}
