namespace PrinoRix
{
    /// <summary>
    /// formAckSet rows of the GEM300 requests (S14, S15, S16), after the rows 0 to 13 that the
    /// handlers pass as numbers. S14F9 and S14F11 share one row.
    /// </summary>
    class graph_com_info
    {
        public const int GRAPH_CJ_REQ           = 14;   // S14F9 / S14F11  OBJACK
        public const int GRAPH_RCP_REQ          = 15;   // S15F13          RMACK
        public const int GRAPH_RCP_CREATE_REQ   = 16;   // S15F3           RMACK
        public const int GRAPH_RCP_RENAME_REQ   = 17;   // S15F5           RMACK
        public const int GRAPH_PRJ_REQ          = 18;   // S16F11          ACKA
        public const int GRAPH_MULTI_PRJ_REQ    = 19;   // S16F15          ACKA
        public const int GRAPH_MULTI_PRJ_DEL    = 20;   // S16F17          ACKA
        public const int GRAPH_PRJ_CMD_REQ      = 21;   // S16F5           ACKA
    }
}
