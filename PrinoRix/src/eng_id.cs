/*
 * Holds only constant identifiers and has no methods or state. It gives fixed unsigned 32-bit
 * numbers to equipment constants, status variables, list markers, data variables, collection
 * events, reports and alarms. It also defines string IDs for a process program, a recipe, a trace
 * and spools. Numbers are grouped by prefix, and some values repeat across groups, so a number is
 * unique only within its own prefix. Code elsewhere reads these by name to tag the values it
 * exchanges.
 */
using System;
using System.Collections.Generic;

namespace PrinoRix
{
    /// <summary>
    /// Every member is const, so callers read values as eng_id.Name without an instance. Because
    /// each use takes the value fixed at build time, code built separately keeps the old numbers
    /// until it is rebuilt.
    /// </summary>
    class eng_id
    {
        //! @class eng_id
        //! @brief define engineerring id for engine

        #region const
        //! Equip Constant
        public const UInt32 EC_Mdln = 1;
        public const UInt32 EC_SoftRev = 2;
        public const UInt32 EC_InitCommState = 4;
        public const UInt32 EC_InitControlState = 5;
        public const UInt32 EC_InitOfflineSubState = 6;
        public const UInt32 EC_SpoolEnable = 7;
        public const UInt32 EC_ControlMode = 80;
        /// <summary>
        /// Per-port access modes are numbered 0x100 plus the port number. For example, port 2 is
        /// 0x102 (258) and port 3 is 0x103 (259).
        /// </summary>
        public const UInt32 EC_PortAccessMode = 0x100;
        public const UInt32 EC_Port1AccessMode = 0x101;
        public const UInt32 EC_Port2AccessMode = 0x102;
        public const UInt32 EC_Port3AccessMode = 0x103;
        /// <summary>
        /// Undock, unclamp and manual settings use the 0x110 block, spool settings use 0x200 and
        /// the test constants use 0x400, so each kind of setting keeps its own range.
        /// </summary>
        public const UInt32 EC_UndockStyle = 0x110;
        public const UInt32 EC_UnClampStyle = 0x112;
        public const UInt32 EC_ManualTimer = 0x113;
        public const UInt32 EC_ManualInType = 0x114;
        public const UInt32 EC_ManualOutType = 0x116;
        public const UInt32 EC_MaxSpoolTransmit = 0x200;
        public const UInt32 EC_OverWriteSpool = 0x201;
        public const UInt32 EC_BinTest = 0x400;
        public const UInt32 EC_Int1Test = 0x401;
        public const UInt32 EC_Int2Test = 0x402;
        public const UInt32 EC_Int4Test = 0x403;
        public const UInt32 EC_SingleTest = 0x404;
        public const UInt32 EC_DoubleTest = 0x405;
        // Status Variable
        public const UInt32 SV_Clock = 0x2000;
        /// <summary>
        /// Status variables count up from 0x2000 (8192). SV_LoadPortId is therefore 8192 + 8 =
        /// 8200.
        /// </summary>
        public const UInt32 SV_CommunicationState = 0x2001;
        public const UInt32 SV_ControlState = 0x2002;
        public const UInt32 SV_CJExecName1 =  0x2003;
        public const UInt32 SV_CJExecName2 = 0x2004;
        public const UInt32 SV_CJExecName3 = 0x2005;
        public const UInt32 SV_ReadyToLoad = 0x2006;
        public const UInt32 SV_LoadPortTransferStatus = 0x2007;
        public const UInt32 SV_LoadPortId = 0x2008;     // 8200
        public const UInt32 SV_LoadCarId = 0x2009;
        public const UInt32 SV_LoadCarIdStatus = 0x200a;
        public const UInt32 SV_LoadSlotMapStatus = 0x200b;
        public const UInt32 SV_LoadPortAssociationStatus = 0x200c;
        public const UInt32 SV_LoadCarAccessStatus = 0x200d;
        public const UInt32 SV_TransferStatus = 0x200e;
        public const UInt32 SV_LotId = 0x200f;
        public const UInt32 SV_SubstID = 0x2010;
        public const UInt32 SV_SubstProcState = 0x2011;
        public const UInt32 SV_SubstState = 0x2012;
        public const UInt32 SV_CarUsage = 0x2013;
        public const UInt32 SV_CarLocation = 0x2014;
        public const UInt32 SV_SubstList = 0x2015;
        public const UInt32 SV_UnloadPortId = 0x2016;
        public const UInt32 SV_UnloadCarId = 0x2017;
        public const UInt32 SV_UnloadCarIdStatus = 0x2018;
        public const UInt32 SV_UnloadSlotMapStatus = 0x2019;
        public const UInt32 SV_UnloadPortAssociationStatus = 0x201a;
        public const UInt32 SV_UnloadCarAccessStatus = 0x201b;
        public const UInt32 SV_AccessModeStatus = 0x201c;
        public const UInt32 SV_Access1ModeStatus = 0x201d;
        public const UInt32 SV_Access2ModeStatus = 0x201e;
        public const UInt32 SV_Access3ModeStatus = 0x201f;
        public const UInt32 SV_Port1ReservedStatus = 0x2020;
        public const UInt32 SV_Port2ReservedStatus = 0x2021;
        public const UInt32 SV_PPID = 0x2022;
        public const UInt32 SV_PrjID = 0x2023;
        public const UInt32 SV_PrjState = 0x2024;
        public const UInt32 SV_CJID = 0x2025;
        public const UInt32 SV_CjState = 0x2026;
        /// <summary>
        /// Written in decimal, 823 is 0x337 and sits outside the 0x2000 block. SV_SpoolStartTime is
        /// 824, so the two spool entries sit side by side apart from their neighbours, and 0x2027
        /// is not assigned here.
        /// </summary>
        public const UInt32 SV_SpoolState = 823;
        public const UInt32 SV_SpoolCountActual = 0x2028;
        public const UInt32 SV_SpoolCountTotal = 0x2029;
        public const UInt32 SV_SpoolFullTime = 0x202a;
        public const UInt32 SV_ControlJobStatus = 0x202b;
        public const UInt32 SV_ProcessJobStatus = 0x202c;
        public const UInt32 SV_WaferTransportState = 0x202d;
        public const UInt32 SV_WaferProcesStatus = 0x202e;
        public const UInt32 SV_WaferLocationStatus = 0x202f;
        public const UInt32 SV_SpoolStartTime = 824;
        /// <summary>
        /// Numbering resumes at 0x203a, leaving 0x2030 to 0x2039 unassigned in this list.
        /// </summary>
        public const UInt32 SV_LimitVid = 0x203a;
        public const UInt32 SV_LimitDir = 0x203b;
        public const UInt32 SV_LimitDVVal = 0x203c;
        public const UInt32 SV_LimitLimitid = 0x203d;
        // List
        public const UInt32 SV_List1 = 254;
        /// <summary>
        /// Each list start has an end marker one higher (254/255 and 252/253), and SV_ListEnd is
        /// 251. The value 254 is also used by CE_TestList and RP_TestList.
        /// </summary>
        public const UInt32 SV_List1_End = 255;
        public const UInt32 SV_List2 = 252;
        public const UInt32 SV_List2_End = 253;
        public const UInt32 SV_ListEnd = 251;
        // Data Variable
        public const UInt32 DV_StartTime = 8300;
        /// <summary>
        /// Data variables start at 8300, which is above the last status variable, 0x203d (8253), so
        /// the two ranges do not overlap. Each temperature has a plain entry and a _bin entry one
        /// higher.
        /// </summary>
        public const UInt32 DV_EndTime = 8301;
        public const UInt32 DV_Temp1 = 8302;
        public const UInt32 DV_Temp1_bin = 8303;
        public const UInt32 DV_Temp2 = 8304;
        public const UInt32 DV_Temp2_bin = 8305;

        // CE
        public const UInt32 CE_Communicating = 2;
        public const UInt32 CE_SpoolDeactivated = 999;
        public const UInt32 CE_ControlState = 100;
        public const UInt32 CE_AlarmOn = 200;
        public const UInt32 CE_AlarmOff = 201;
        /// <summary>
        /// Port access-mode events are 2200 plus the port number, which matches the 0x100-plus-port
        /// pattern of the equipment constants.
        /// </summary>
        public const UInt32 CE_PortAccessMode = 2200;
        public const UInt32 CE_Port1AccessMode = 2201;
        public const UInt32 CE_Port2AccessMode = 2202;
        public const UInt32 CE_Port3AccessMode = 2203;
        public const UInt32 CE_ReadyToLoad = 15600;
        /// <summary>
        /// This value matches RP_LoadPort, and CE_ReadyToLoad matches RP_ReadyToLoad. An event
        /// number is distinct only among CE_ values, so a bare number alone does not tell which
        /// group it came from.
        /// </summary>
        public const UInt32 CE_LoadTransferBlocked = 15792;
        public const UInt32 CE_LoadMaterialArrived = 15793;
        public const UInt32 CE_LoadWaitingForHost = 15794;
        public const UInt32 CE_LoadAssociated = 15795;
        public const UInt32 CE_IdVerifyOK = 15796;
        public const UInt32 CE_OpenFoup = 15797;
        public const UInt32 CE_SlotMapVerifyOK = 15798;
        public const UInt32 CE_SubstAtSource = 15799;
        public const UInt32 CE_SubstOccupied = 15800;
        public const UInt32 CE_PrJobPooled = 15801;
        /// <summary>
        /// The sequence jumps from 15801 to 15808, and later from 15817 to 15824. The numbers
        /// between these are unassigned here.
        /// </summary>
        public const UInt32 CE_CJobQueued = 15808;
        public const UInt32 CE_CJobSelected = 15809;
        public const UInt32 CE_ExecBegan = 15810;
        public const UInt32 CE_PrJobSetup = 15811;
        public const UInt32 CE_CarInAccess = 15812;
        public const UInt32 CE_SubstAtWork = 15813;
        public const UInt32 CE_SubstInProcess = 15814;
        public const UInt32 CE_PrJobProcessing = 15815;
        public const UInt32 CE_SubstProcessingComplete = 15816;
        public const UInt32 CE_ProcessingComplete = 15817;
        public const UInt32 CE_SubstAtDestination = 15824;
        public const UInt32 CE_PrJobComplete = 15825;
        public const UInt32 CE_CJobComplete = 15826;
        public const UInt32 CE_CJobDeleted = 15827;
        public const UInt32 CE_CloseFoup = 15828;
        public const UInt32 CE_CarComplete = 15829;
        public const UInt32 CE_ReadyToUnload = 15856;
        public const UInt32 CE_UnLoadTransferBlocked = 15857;
        public const UInt32 CE_MaterialRemoved = 15858;
        public const UInt32 CE_CarDeleted = 15859;
        public const UInt32 CE_LoadNotAssociated = 15861;
        public const UInt32 CE_LimitChange = 15862;
        public const UInt32 CE_TestList = 254;

        // RPRT
        public const UInt32 RP_Communicating = 10;
        public const UInt32 RP_ControlState = 100;
        /// <summary>
        /// Port access-mode reports are 1200 plus the port number, 1000 below the matching CE_
        /// values.
        /// </summary>
        public const UInt32 RP_PortAccessMode = 1200;
        public const UInt32 RP_Port1AccessMode = 1201;
        public const UInt32 RP_Port2AccessMode = 1202;
        public const UInt32 RP_Port3AccessMode = 1203;
        public const UInt32 RP_ReadyToLoad = 15600;
        public const UInt32 RP_LoadPort = 15792;
        public const UInt32 RP_SubstAtSource = 15856;
        public const UInt32 RP_SubstReport = 15857;
        public const UInt32 RP_PrJobReport = 15870;
        public const UInt32 RP_CJobReport = 15871;
        public const UInt32 RP_LimitChange = 15872;
        /// <summary>
        /// Listed last but numbered below the preceding reports, 15808 equals CE_CJobQueued and
        /// falls between RP_LoadPort and RP_SubstAtSource.
        /// </summary>
        public const UInt32 RP_UnloadPort = 15808;
        public const UInt32 RP_TestList = 254;

        // ALID
        public const UInt32 AL_AlarmTempOver = 1;
        /// <summary>
        /// Pressure alarms are 100 plus the sensor number, kept apart from the temperature alarm at
        /// 1.
        /// </summary>
        public const UInt32 AL_AlarmPressure_1_Low = 101;
        public const UInt32 AL_AlarmPressure_2_Low = 102;
        public const UInt32 AL_AlarmPressure_3_Low = 103;

        // PP ID
        public const string pp_1 = "PP-1111 "; // Process Program ID
        /// <summary>
        /// The pp_1 string above ends with a space, which is part of its value, so it only equals
        /// text that also has that trailing space. fpp_1 has none.
        /// </summary>
        public const string fpp_1 = "PPID001";  // formatted Process Program ID

        // RCP ID
        public const string rcp_process_A = "RCP100";

        // Trace ID
        public const string trace_1 = "TRACE1";

        // Spool ID
        public const string spool_2 = "spool_2";
        /// <summary>
        /// Each spool ID is a string equal to its own constant name, and only spools 2, 3 and 6 are
        /// defined.
        /// </summary>
        public const string spool_3 = "spool_3";
        public const string spool_6 = "spool_6";

        #endregion

    }
}
