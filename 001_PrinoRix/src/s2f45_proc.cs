namespace PrinoRix
{
  class s2f45_proc
  {
    /// <summary>
    /// Only a log helper is defined here; no handler exists in this class.
    /// </summary>
    private static void OutLog(string str)
    {
      formMain.fm.OutLog(str + "\n");
    }
  }
}
