namespace PrinoRix
{
    /// <summary>
    /// Function numbers disp_prj_info prints in its headers ("S16F" + func).
    /// </summary>
    class graph_prj_info
    {
        public const int GRAPH_PRJID_LIST_RSP_DISP  = 18;   // S16F18 PRJobDequeue reply
    }
}
