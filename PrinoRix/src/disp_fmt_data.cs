/*
 * Holds only the same private OutLog helper as the other display classes.
 */
namespace PrinoRix
{
    class disp_fmt_data
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

    }
}
