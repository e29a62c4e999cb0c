using System;
using System.IO;
using System.Windows.Forms;
using ValreTec;

namespace ValreTecCsvExample
{
    /// <summary>
    /// Fills a grid with a few rows and exports it to CSV in the current folder, once without and once
    /// with the angle brackets around column 1; each file is then opened with the file viewer.
    /// </summary>
    static class Program
    {
        [STAThread]
        static void Main()
        {
            PrilavelDgvCsv.SetExcelProgram(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fileview.exe"));

            DataGridView dgv = new DataGridView();
            dgv.AllowUserToAddRows = false;
            dgv.Columns.Add("id", "ID");
            dgv.Columns.Add("name", "Name");
            dgv.Columns.Add("value", "Value");
            dgv.Rows.Add(1, "Mdln", "DEMO01");
            dgv.Rows.Add(2, "SoftRev", "V01.00");
            dgv.Rows.Add(5, "InitControlState", "2");

            for (int flag = 0; flag <= 1; flag++)
            {
                string file = Path.Combine(Environment.CurrentDirectory, "example_" + flag + ".csv");
                int ret = PrilavelDgvCsv.DgvOutCsv(dgv, file, flag);
                Console.WriteLine(file + " ret=" + ret);
            }
        }
    }
}
