Imports DshEngClass

''' <summary>
''' ID tables for the demo equipment. Numeric IDs are UInteger to match the UInteger vid arrays read
''' by disp_linked_var. Inside a section the constants are not kept in numeric order.
''' </summary>
Public Class eng_id
    '
    '############################################################################
    '   ECID数据定义
    '############################################################################
    '
    Public Const EC_Mdln As UInteger = 1
    ''' <summary>
    ''' disp_linked_var turns any list member into a DshV by number alone. So a value in the EC, SV
    ''' or DV section must not be reused in either of the other two. At present none of the three
    ''' sections share a number.
    ''' </summary>
    Public Const EC_SoftRev As UInteger = 2
    ''' <summary>
    ''' EC values 4 to 7 follow EC_SoftRev without a gap, but 3 is left unused between 2 and 4. All
    ''' these IDs are Public Const, so .NET copies each value into any compiled assembly that reads
    ''' it. A changed number reaches such an assembly only after it is rebuilt.
    ''' </summary>
    Public Const EC_InitCommState As UInteger = 4
    Public Const EC_InitControlState As UInteger = 5
    Public Const EC_InitOfflineSubState As UInteger = 6
    Public Const EC_SpoolEnable As UInteger = 7
    ''' <summary>
    ''' 80 stands alone, well below the next EC value of 256, and is not part of the port block that
    ''' follows it.
    ''' </summary>
    Public Const EC_ControlMode As UInteger = 80
    ''' <summary>
    ''' EC_PortNAccessMode = 256 + N, so port 3 is 259. The matching SV, CE and RP sets use 8220 +
    ''' N, 2200 + N and 1200 + N.
    ''' </summary>
    Public Const EC_PortAccessMode As UInteger = 256
    ''' <summary>
    ''' Ports 1 to 3 take 257 to 259. A fourth port on this pattern would be 260, which no constant
    ''' in the class uses yet.
    ''' </summary>
    Public Const EC_Port1AccessMode As UInteger = 257
    Public Const EC_Port2AccessMode As UInteger = 258
    Public Const EC_Port3AccessMode As UInteger = 259
    ''' <summary>
    ''' The undock, unclamp and manual settings use 272 to 278 with 273 and 277 skipped, so these
    ''' numbers are not a contiguous run.
    ''' </summary>
    Public Const EC_UndockStyle As UInteger = 272
    Public Const EC_UnClampStyle As UInteger = 274
    Public Const EC_ManualTimer As UInteger = 275
    Public Const EC_ManualInType As UInteger = 276
    Public Const EC_ManualOutType As UInteger = 278
    ''' <summary>
    ''' 512 and 513 form their own pair, apart from the port block at 256 and the test block at
    ''' 1024.
    ''' </summary>
    Public Const EC_MaxSpoolTransmit As UInteger = 512
    Public Const EC_OverWriteSpool As UInteger = 513
    ''' <summary>
    ''' The test variables take 1024 to 1029, one for each format named in the constants. EC_List1
    ''' at 1030 continues the same run.
    ''' </summary>
    Public Const EC_BinTest As UInteger = 1024
    Public Const EC_Int1Test As UInteger = 1025
    Public Const EC_Int2Test As UInteger = 1026
    Public Const EC_Int4Test As UInteger = 1027
    Public Const EC_SingleTest As UInteger = 1028
    Public Const EC_DoubleTest As UInteger = 1029
    Public Const EC_List1 As UInteger = 1030
    ''' <summary>
    ''' EC_ArrayVar is 1500 and DV_ArrayVar is 8500, exactly 7000 higher. The same offset separates
    ''' EC_ListVid at 1600 from DV_ListVid at 8600.
    ''' </summary>
    Public Const EC_ArrayVar As UInteger = 1500
    ''' <summary>
    ''' EC_ListVid_N = 1600 + N for N from 1 to 32, so the members follow the list's own ID directly
    ''' and EC_ListVid_32 is 1632.
    ''' </summary>
    Public Const EC_ListVid As UInteger = 1600
    ''' <summary>
    ''' Adding 7000 to any EC list member gives the DV list member with the same N. For example,
    ''' EC_ListVid_5 is 1605 and DV_ListVid_5 is 8605.
    ''' </summary>
    Public Const EC_ListVid_1 As UInteger = 1601
    Public Const EC_ListVid_2 As UInteger = 1602
    Public Const EC_ListVid_3 As UInteger = 1603
    Public Const EC_ListVid_4 As UInteger = 1604
    Public Const EC_ListVid_5 As UInteger = 1605
    Public Const EC_ListVid_6 As UInteger = 1606
    Public Const EC_ListVid_7 As UInteger = 1607
    Public Const EC_ListVid_8 As UInteger = 1608
    Public Const EC_ListVid_9 As UInteger = 1609
    Public Const EC_ListVid_10 As UInteger = 1610
    Public Const EC_ListVid_11 As UInteger = 1611
    Public Const EC_ListVid_12 As UInteger = 1612
    Public Const EC_ListVid_13 As UInteger = 1613
    Public Const EC_ListVid_14 As UInteger = 1614
    Public Const EC_ListVid_15 As UInteger = 1615
    Public Const EC_ListVid_16 As UInteger = 1616
    Public Const EC_ListVid_17 As UInteger = 1617
    Public Const EC_ListVid_18 As UInteger = 1618
    Public Const EC_ListVid_19 As UInteger = 1619
    Public Const EC_ListVid_20 As UInteger = 1620
    Public Const EC_ListVid_21 As UInteger = 1621
    Public Const EC_ListVid_22 As UInteger = 1622
    Public Const EC_ListVid_23 As UInteger = 1623
    Public Const EC_ListVid_24 As UInteger = 1624
    Public Const EC_ListVid_25 As UInteger = 1625
    Public Const EC_ListVid_26 As UInteger = 1626
    Public Const EC_ListVid_27 As UInteger = 1627
    Public Const EC_ListVid_28 As UInteger = 1628
    Public Const EC_ListVid_29 As UInteger = 1629
    Public Const EC_ListVid_30 As UInteger = 1630
    Public Const EC_ListVid_31 As UInteger = 1631
    ''' <summary>
    ''' 1632 is the highest EC value, so every EC number stays below the SV block that starts at
    ''' 8192 and the DV block that starts at 8300.
    ''' </summary>
    Public Const EC_ListVid_32 As UInteger = 1632
    '
    '############################################################################
    '   SVID数据定义
    '############################################################################
    '
    Public Const SV_Clock As UInteger = 8192
    ''' <summary>
    ''' From SV_Clock at 8192 the values rise by one per line up to SV_SpoolStartTime at 8240. Here
    ''' the declaration order matches the numbers.
    ''' </summary>
    Public Const SV_CommunicationState As UInteger = 8193
    Public Const SV_ControlState As UInteger = 8194
    ''' <summary>
    ''' The three names ending in 1 to 3 take 8195 to 8197, so name N is 8194 + N.
    ''' </summary>
    Public Const SV_CJExecName1 As UInteger = 8195
    Public Const SV_CJExecName2 As UInteger = 8196
    Public Const SV_CJExecName3 As UInteger = 8197
    Public Const SV_ReadyToLoad As UInteger = 8198
    Public Const SV_LoadPortTransferStatus As UInteger = 8199
    ''' <summary>
    ''' The load block 8200 to 8205 and the unload block 8214 to 8219 list the same six fields in
    ''' the same order. Each unload ID is therefore its load ID plus 14, for example 8201 and 8215
    ''' for the carrier ID.
    ''' </summary>
    Public Const SV_LoadPortId As UInteger = 8200
    Public Const SV_LoadCarId As UInteger = 8201
    Public Const SV_LoadCarIdStatus As UInteger = 8202
    Public Const SV_LoadSlotMapStatus As UInteger = 8203
    Public Const SV_LoadPortAssociationStatus As UInteger = 8204
    Public Const SV_LoadCarAccessStatus As UInteger = 8205
    Public Const SV_TransferStatus As UInteger = 8206
    Public Const SV_LotId As UInteger = 8207
    Public Const SV_SubstID As UInteger = 8208
    Public Const SV_SubstProcState As UInteger = 8209
    Public Const SV_SubstState As UInteger = 8210
    Public Const SV_CarUsage As UInteger = 8211
    Public Const SV_CarLocation As UInteger = 8212
    Public Const SV_SubstList As UInteger = 8213
    Public Const SV_UnloadPortId As UInteger = 8214
    Public Const SV_UnloadCarId As UInteger = 8215
    Public Const SV_UnloadCarIdStatus As UInteger = 8216
    Public Const SV_UnloadSlotMapStatus As UInteger = 8217
    Public Const SV_UnloadPortAssociationStatus As UInteger = 8218
    Public Const SV_UnloadCarAccessStatus As UInteger = 8219
    Public Const SV_AccessModeStatus As UInteger = 8220
    Public Const SV_Access1ModeStatus As UInteger = 8221
    Public Const SV_Access2ModeStatus As UInteger = 8222
    Public Const SV_Access3ModeStatus As UInteger = 8223
    ''' <summary>
    ''' Only ports 1 and 2 have a reserved status, at 8224 and 8225, while the access mode values
    ''' above cover three ports.
    ''' </summary>
    Public Const SV_Port1ReservedStatus As UInteger = 8224
    Public Const SV_Port2ReservedStatus As UInteger = 8225
    Public Const SV_PPID As UInteger = 8226
    ''' <summary>
    ''' In 8227 to 8230 the process job comes before the control job. In the status pair at 8235 and
    ''' 8236 the control job comes first.
    ''' </summary>
    Public Const SV_PrjID As UInteger = 8227
    Public Const SV_PrjState As UInteger = 8228
    Public Const SV_CJID As UInteger = 8229
    Public Const SV_CjState As UInteger = 8230
    ''' <summary>
    ''' The spool values run 8231 to 8234. SV_SpoolStartTime joins them only at 8240, after the
    ''' three wafer values.
    ''' </summary>
    Public Const SV_SpoolState As UInteger = 8231
    Public Const SV_SpoolCountActual As UInteger = 8232
    Public Const SV_SpoolCountTotal As UInteger = 8233
    Public Const SV_SpoolFullTime As UInteger = 8234
    Public Const SV_ControlJobStatus As UInteger = 8235
    Public Const SV_ProcessJobStatus As UInteger = 8236
    ''' <summary>
    ''' The wafer values take 8237 to 8239, directly before the last value of the contiguous block.
    ''' </summary>
    Public Const SV_WaferTransportState As UInteger = 8237
    Public Const SV_WaferProcesStatus As UInteger = 8238
    Public Const SV_WaferLocationStatus As UInteger = 8239
    Public Const SV_SpoolStartTime As UInteger = 8240
    ''' <summary>
    ''' The limit variables start at 8250, leaving 8241 to 8249 unused.
    ''' </summary>
    Public Const SV_LimitVid As UInteger = 8250
    ''' <summary>
    ''' The limit values stay consecutive from 8250 to 8253, still below 8300, where the DV section
    ''' begins.
    ''' </summary>
    Public Const SV_LimitDir As UInteger = 8251
    Public Const SV_LimitDVVal As UInteger = 8252
    Public Const SV_LimitLimitid As UInteger = 8253
    ''' <summary>
    ''' The values are 250, 254 and 252, which is not name order. 254 is also CE_TestList and
    ''' RP_TestList.
    ''' </summary>
    Public Const SV_List0 As UInteger = 250
    Public Const SV_List1 As UInteger = 254
    Public Const SV_List2 As UInteger = 252
    ''' <summary>
    ''' Declared before the slots although its value is higher. SV_SlotMapNN = 3000 + NN for 25
    ''' slots, 00 to 24. 3100 is also CE_SlotMapList, and 3000 is also RP_SlotMapList.
    ''' </summary>
    Public Const SV_SlotMapList As UInteger = 3100
    Public Const SV_SlotMap00 As UInteger = 3000
    Public Const SV_SlotMap01 As UInteger = 3001
    Public Const SV_SlotMap02 As UInteger = 3002
    Public Const SV_SlotMap03 As UInteger = 3003
    Public Const SV_SlotMap04 As UInteger = 3004
    Public Const SV_SlotMap05 As UInteger = 3005
    Public Const SV_SlotMap06 As UInteger = 3006
    Public Const SV_SlotMap07 As UInteger = 3007
    Public Const SV_SlotMap08 As UInteger = 3008
    Public Const SV_SlotMap09 As UInteger = 3009
    Public Const SV_SlotMap10 As UInteger = 3010
    Public Const SV_SlotMap11 As UInteger = 3011
    Public Const SV_SlotMap12 As UInteger = 3012
    Public Const SV_SlotMap13 As UInteger = 3013
    Public Const SV_SlotMap14 As UInteger = 3014
    Public Const SV_SlotMap15 As UInteger = 3015
    Public Const SV_SlotMap16 As UInteger = 3016
    Public Const SV_SlotMap17 As UInteger = 3017
    Public Const SV_SlotMap18 As UInteger = 3018
    Public Const SV_SlotMap19 As UInteger = 3019
    Public Const SV_SlotMap20 As UInteger = 3020
    Public Const SV_SlotMap21 As UInteger = 3021
    Public Const SV_SlotMap22 As UInteger = 3022
    Public Const SV_SlotMap23 As UInteger = 3023
    ''' <summary>
    ''' 3024 ends the slot block. 3025 to 3099 are unused below SV_SlotMapList at 3100.
    ''' </summary>
    Public Const SV_SlotMap24 As UInteger = 3024
    ''' <summary>
    ''' SV_EventsEnabled at 3500 lies between the slot map list at 3100 and SV_ListVid at 3600.
    ''' CE_EventsEnabled is 3110 and RP_EventsEnabled is 15810, so these three names have three
    ''' different numbers.
    ''' </summary>
    Public Const SV_EventsEnabled As UInteger = 3500
    ''' <summary>
    ''' The members of this list do not follow its ID. SV_ListVid_N = 19999 + N, so _1 is 20000 and
    ''' _64 is 20063. There are 64 members, where the EC and DV lists have 32.
    ''' </summary>
    Public Const SV_ListVid As UInteger = 3600
    ''' <summary>
    ''' Adding N to SV_ListVid, as works for the EC and DV lists, gives 3600 + N. No constant in the
    ''' class uses those numbers.
    ''' </summary>
    Public Const SV_ListVid_1 As UInteger = 20000
    Public Const SV_ListVid_2 As UInteger = 20001
    Public Const SV_ListVid_3 As UInteger = 20002
    Public Const SV_ListVid_4 As UInteger = 20003
    Public Const SV_ListVid_5 As UInteger = 20004
    Public Const SV_ListVid_6 As UInteger = 20005
    Public Const SV_ListVid_7 As UInteger = 20006
    Public Const SV_ListVid_8 As UInteger = 20007
    Public Const SV_ListVid_9 As UInteger = 20008
    Public Const SV_ListVid_10 As UInteger = 20009
    Public Const SV_ListVid_11 As UInteger = 20010
    Public Const SV_ListVid_12 As UInteger = 20011
    Public Const SV_ListVid_13 As UInteger = 20012
    Public Const SV_ListVid_14 As UInteger = 20013
    Public Const SV_ListVid_15 As UInteger = 20014
    Public Const SV_ListVid_16 As UInteger = 20015
    Public Const SV_ListVid_17 As UInteger = 20016
    Public Const SV_ListVid_18 As UInteger = 20017
    Public Const SV_ListVid_19 As UInteger = 20018
    Public Const SV_ListVid_20 As UInteger = 20019
    Public Const SV_ListVid_21 As UInteger = 20020
    Public Const SV_ListVid_22 As UInteger = 20021
    Public Const SV_ListVid_23 As UInteger = 20022
    Public Const SV_ListVid_24 As UInteger = 20023
    Public Const SV_ListVid_25 As UInteger = 20024
    Public Const SV_ListVid_26 As UInteger = 20025
    Public Const SV_ListVid_27 As UInteger = 20026
    Public Const SV_ListVid_28 As UInteger = 20027
    Public Const SV_ListVid_29 As UInteger = 20028
    Public Const SV_ListVid_30 As UInteger = 20029
    Public Const SV_ListVid_31 As UInteger = 20030
    Public Const SV_ListVid_32 As UInteger = 20031
    Public Const SV_ListVid_33 As UInteger = 20032
    Public Const SV_ListVid_34 As UInteger = 20033
    Public Const SV_ListVid_35 As UInteger = 20034
    Public Const SV_ListVid_36 As UInteger = 20035
    Public Const SV_ListVid_37 As UInteger = 20036
    Public Const SV_ListVid_38 As UInteger = 20037
    Public Const SV_ListVid_39 As UInteger = 20038
    Public Const SV_ListVid_40 As UInteger = 20039
    Public Const SV_ListVid_41 As UInteger = 20040
    Public Const SV_ListVid_42 As UInteger = 20041
    Public Const SV_ListVid_43 As UInteger = 20042
    Public Const SV_ListVid_44 As UInteger = 20043
    Public Const SV_ListVid_45 As UInteger = 20044
    Public Const SV_ListVid_46 As UInteger = 20045
    Public Const SV_ListVid_47 As UInteger = 20046
    Public Const SV_ListVid_48 As UInteger = 20047
    Public Const SV_ListVid_49 As UInteger = 20048
    Public Const SV_ListVid_50 As UInteger = 20049
    Public Const SV_ListVid_51 As UInteger = 20050
    Public Const SV_ListVid_52 As UInteger = 20051
    Public Const SV_ListVid_53 As UInteger = 20052
    Public Const SV_ListVid_54 As UInteger = 20053
    Public Const SV_ListVid_55 As UInteger = 20054
    Public Const SV_ListVid_56 As UInteger = 20055
    Public Const SV_ListVid_57 As UInteger = 20056
    Public Const SV_ListVid_58 As UInteger = 20057
    Public Const SV_ListVid_59 As UInteger = 20058
    Public Const SV_ListVid_60 As UInteger = 20059
    Public Const SV_ListVid_61 As UInteger = 20060
    Public Const SV_ListVid_62 As UInteger = 20061
    Public Const SV_ListVid_63 As UInteger = 20062
    ''' <summary>
    ''' 20063 is the highest numeric ID in the class, above every event number (at most 15862) and
    ''' every report number (at most 15872).
    ''' </summary>
    Public Const SV_ListVid_64 As UInteger = 20063
    '
    '############################################################################
    '   DVID数据定义
    '############################################################################
    '
    Public Const DV_StartTime As UInteger = 8300
    ''' <summary>
    ''' DV values start at 8300, above the last SV limit value of 8253, and run without a gap up to
    ''' DV_List1 at 8306.
    ''' </summary>
    Public Const DV_EndTime As UInteger = 8301
    Public Const DV_Temp1 As UInteger = 8302
    ''' <summary>
    ''' Each temperature has a value and a _bin variant on adjacent numbers: temperature N uses 8300
    ''' + 2N and its _bin 8301 + 2N. Temp2 is therefore 8304 and Temp2_bin is 8305.
    ''' </summary>
    Public Const DV_Temp1_bin As UInteger = 8303
    Public Const DV_Temp2 As UInteger = 8304
    Public Const DV_Temp2_bin As UInteger = 8305
    Public Const DV_List1 As UInteger = 8306
    Public Const DV_ArrayVar As UInteger = 8500
    ''' <summary>
    ''' Declared out of order. The values still run 8500, 8501, 8502 for ArrayVar, ArrayVar1 and
    ''' ArrayVar2.
    ''' </summary>
    Public Const DV_ArrayVar2 As UInteger = 8502
    Public Const DV_ArrayVar1 As UInteger = 8501
    ''' <summary>
    ''' DV_ListVid_N = 8600 + N for N from 1 to 32, so DV_ListVid_32 is 8632.
    ''' </summary>
    Public Const DV_ListVid As UInteger = 8600
    Public Const DV_ListVid_1 As UInteger = 8601
    Public Const DV_ListVid_2 As UInteger = 8602
    Public Const DV_ListVid_3 As UInteger = 8603
    Public Const DV_ListVid_4 As UInteger = 8604
    Public Const DV_ListVid_5 As UInteger = 8605
    Public Const DV_ListVid_6 As UInteger = 8606
    Public Const DV_ListVid_7 As UInteger = 8607
    Public Const DV_ListVid_8 As UInteger = 8608
    Public Const DV_ListVid_9 As UInteger = 8609
    Public Const DV_ListVid_10 As UInteger = 8610
    Public Const DV_ListVid_11 As UInteger = 8611
    Public Const DV_ListVid_12 As UInteger = 8612
    Public Const DV_ListVid_13 As UInteger = 8613
    Public Const DV_ListVid_14 As UInteger = 8614
    Public Const DV_ListVid_15 As UInteger = 8615
    Public Const DV_ListVid_16 As UInteger = 8616
    Public Const DV_ListVid_17 As UInteger = 8617
    Public Const DV_ListVid_18 As UInteger = 8618
    Public Const DV_ListVid_19 As UInteger = 8619
    Public Const DV_ListVid_20 As UInteger = 8620
    Public Const DV_ListVid_21 As UInteger = 8621
    Public Const DV_ListVid_22 As UInteger = 8622
    Public Const DV_ListVid_23 As UInteger = 8623
    Public Const DV_ListVid_24 As UInteger = 8624
    Public Const DV_ListVid_25 As UInteger = 8625
    Public Const DV_ListVid_26 As UInteger = 8626
    Public Const DV_ListVid_27 As UInteger = 8627
    Public Const DV_ListVid_28 As UInteger = 8628
    Public Const DV_ListVid_29 As UInteger = 8629
    Public Const DV_ListVid_30 As UInteger = 8630
    Public Const DV_ListVid_31 As UInteger = 8631
    ''' <summary>
    ''' 8632 is the highest DV value. No EC or SV value lies between 8254 and 19999, so the whole DV
    ''' range is free of the other two variable sections.
    ''' </summary>
    Public Const DV_ListVid_32 As UInteger = 8632
    '
    '############################################################################
    '   CEID数据定义
    '############################################################################
    '
    Public Const CE_Communicating As UInteger = 2
    ''' <summary>
    ''' Event IDs are not sorted: 999 sits between 2 and 100. Several event numbers also appear in
    ''' the report section, for example 15600 and 15792. A search by number alone therefore finds
    ''' constants in both sections.
    ''' </summary>
    Public Const CE_SpoolDeactivated As UInteger = 999
    ''' <summary>
    ''' CE_ControlState and RP_ControlState both use 100, while CE_Communicating is 2 and
    ''' RP_Communicating is 10. Only some event and report pairs with matching names share a number.
    ''' </summary>
    Public Const CE_ControlState As UInteger = 100
    ''' <summary>
    ''' The alarm on and off events take 200 and 201. The alarm IDs in the ALID section use their
    ''' own numbers, 1 and 101 to 103.
    ''' </summary>
    Public Const CE_AlarmOn As UInteger = 200
    Public Const CE_AlarmOff As UInteger = 201
    Public Const CE_PortAccessMode As UInteger = 2200
    Public Const CE_Port1AccessMode As UInteger = 2201
    Public Const CE_Port2AccessMode As UInteger = 2202
    Public Const CE_Port3AccessMode As UInteger = 2203
    ''' <summary>
    ''' The load and unload events come in blocks: 15792 to 15802, 15808 to 15817, 15824 to 15829,
    ''' and 15856 to 15862 without 15860.
    ''' </summary>
    Public Const CE_ReadyToLoad As UInteger = 15600
    ''' <summary>
    ''' CE_LoadTransferBlocked shares 15792 with RP_LoadPort, so the first event of the load block
    ''' and that report have the same number.
    ''' </summary>
    Public Const CE_LoadTransferBlocked As UInteger = 15792
    Public Const CE_LoadMaterialArrived As UInteger = 15793
    Public Const CE_LoadWaitingForHost As UInteger = 15794
    Public Const CE_LoadAssociated As UInteger = 15795
    Public Const CE_IdVerifyOK As UInteger = 15796
    Public Const CE_OpenFoup As UInteger = 15797
    Public Const CE_SlotMapVerifyOK As UInteger = 15798
    Public Const CE_SubstAtSource As UInteger = 15799
    Public Const CE_SubstOccupied As UInteger = 15800
    Public Const CE_PrJobPooled As UInteger = 15801
    Public Const CE_PrJobPause As UInteger = 15802
    ''' <summary>
    ''' The job block begins at 15808, the number RP_UnloadPort also uses.
    ''' </summary>
    Public Const CE_CJobQueued As UInteger = 15808
    Public Const CE_CJobSelected As UInteger = 15809
    Public Const CE_ExecBegan As UInteger = 15810
    Public Const CE_PrJobSetup As UInteger = 15811
    Public Const CE_CarInAccess As UInteger = 15812
    Public Const CE_SubstAtWork As UInteger = 15813
    Public Const CE_SubstInProcess As UInteger = 15814
    Public Const CE_PrJobProcessing As UInteger = 15815
    Public Const CE_SubstProcessingComplete As UInteger = 15816
    Public Const CE_ProcessingComplete As UInteger = 15817
    Public Const CE_SubstAtDestination As UInteger = 15824
    Public Const CE_PrJobComplete As UInteger = 15825
    Public Const CE_CJobComplete As UInteger = 15826
    Public Const CE_CJobDeleted As UInteger = 15827
    Public Const CE_CloseFoup As UInteger = 15828
    Public Const CE_CarComplete As UInteger = 15829
    Public Const CE_ReadyToUnload As UInteger = 15856
    Public Const CE_UnLoadTransferBlocked As UInteger = 15857
    Public Const CE_MaterialRemoved As UInteger = 15858
    Public Const CE_CarDeleted As UInteger = 15859
    Public Const CE_LoadNotAssociated As UInteger = 15861
    ''' <summary>
    ''' CE_LimitChange is 15862 while RP_LimitChange is 15872, so these two matching names differ by
    ''' 10.
    ''' </summary>
    Public Const CE_LimitChange As UInteger = 15862
    Public Const CE_TestList As UInteger = 254
    ''' <summary>
    ''' CE_NestTest is 800 and RP_NestTest is 9999. Unlike the test list at 254, the nested test
    ''' event and report do not share a number.
    ''' </summary>
    Public Const CE_NestTest As UInteger = 800
    Public Const CE_SlotMapList As UInteger = 3100
    Public Const CE_EventsEnabled As UInteger = 3110
    ''' <summary>
    ''' The sample events are 3110 to 3114. Their reports below use 15810 to 15814 instead.
    ''' </summary>
    Public Const CE_ArraySample As UInteger = 3111
    ''' <summary>
    ''' The three vid list samples keep the order SV, EC, DV both in the event numbers 3112 to 3114
    ''' and in the report numbers 15812 to 15814.
    ''' </summary>
    Public Const CE_VidListSampleSV As UInteger = 3112
    Public Const CE_VidListSampleEC As UInteger = 3113
    Public Const CE_VidListSampleDV As UInteger = 3114
    '
    '############################################################################
    '   RPID数据定义
    '############################################################################
    '
    Public Const RP_Communicating As UInteger = 10
    ''' <summary>
    ''' RP_PortNAccessMode = 1200 + N, a thousand below the matching event IDs, so port 2 gives 1202
    ''' here and 2202 there.
    ''' </summary>
    Public Const RP_ControlState As UInteger = 100
    Public Const RP_PortAccessMode As UInteger = 1200
    Public Const RP_Port1AccessMode As UInteger = 1201
    Public Const RP_Port2AccessMode As UInteger = 1202
    Public Const RP_Port3AccessMode As UInteger = 1203
    ''' <summary>
    ''' 15600 is also the number of CE_ReadyToLoad, so this report and that event share both name
    ''' and value.
    ''' </summary>
    Public Const RP_ReadyToLoad As UInteger = 15600
    Public Const RP_LoadPort As UInteger = 15792
    ''' <summary>
    ''' This report has the same name as CE_SubstAtSource, but its number, 15856, is that of
    ''' CE_ReadyToUnload. CE_SubstAtSource itself is 15799.
    ''' </summary>
    Public Const RP_SubstAtSource As UInteger = 15856
    ''' <summary>
    ''' 15857 is also CE_UnLoadTransferBlocked.
    ''' </summary>
    Public Const RP_SubstReport As UInteger = 15857
    ''' <summary>
    ''' No event uses 15870 to 15872, so these three reports have numbers of their own.
    ''' </summary>
    Public Const RP_PrJobReport As UInteger = 15870
    Public Const RP_CJobReport As UInteger = 15871
    Public Const RP_LimitChange As UInteger = 15872
    ''' <summary>
    ''' Declared among higher values. 15808 lies below RP_PrJobReport and is also the number of
    ''' CE_CJobQueued.
    ''' </summary>
    Public Const RP_UnloadPort As UInteger = 15808
    Public Const RP_TestList As UInteger = 254
    Public Const RP_NestTest As UInteger = 9999
    ''' <summary>
    ''' 3000 here differs from the 3100 used for SV_SlotMapList and CE_SlotMapList.
    ''' </summary>
    Public Const RP_SlotMapList As UInteger = 3000
    ''' <summary>
    ''' 15810 to 15814 are also the numbers of CE_ExecBegan through CE_SubstInProcess.
    ''' </summary>
    Public Const RP_EventsEnabled As UInteger = 15810
    ''' <summary>
    ''' Each sample report is its event number plus 12700. For example, CE_ArraySample is 3111 and
    ''' RP_ArraySample is 15811.
    ''' </summary>
    Public Const RP_ArraySample As UInteger = 15811
    Public Const RP_VidListSampleSV As UInteger = 15812
    Public Const RP_VidListSampleEC As UInteger = 15813
    Public Const RP_VidListSampleDV As UInteger = 15814
    '
    '############################################################################
    '   ALID数据定义
    '############################################################################
    Public Const AL_AlarmTempOver As UInteger = 1
    ''' <summary>
    ''' AL_AlarmPressure_N_Low = 100 + N, so pressure 3 is 103. The temperature alarm stands apart
    ''' at 1.
    ''' </summary>
    Public Const AL_AlarmPressure_1_Low As UInteger = 101
    ''' <summary>
    ''' Pressures 1 to 3 have only low alarms, at 101 to 103. This section defines no high pressure
    ''' alarm.
    ''' </summary>
    Public Const AL_AlarmPressure_2_Low As UInteger = 102
    Public Const AL_AlarmPressure_3_Low As UInteger = 103
    '
    '############################################################################
    '   PPID数据定义
    '############################################################################
    Public Const pp_1 As String = "PP-1111 "
    '
    '############################################################################
    '   FFPPID数据定义
    '############################################################################
    '
    Public Const fpp_1 As String = "PPID001"
    '
    '############################################################################
    '   配方ID定义
    '############################################################################
    '
    Public Const rcp_process_A As String = "RCP100"
    '
    '############################################################################
    '   TRACE定义
    '############################################################################
    '
    Public Const trace_1 As String = "TRACE1"
    '
    '############################################################################
    '   SPOOL定义
    '############################################################################
    '
    Public Const SP_F5 As String = "SP_F5"
    ''' <summary>
    ''' Each spool string is the same text as the name of its constant, so SP_F8 holds the text
    ''' SP_F8.
    ''' </summary>
    Public Const SP_F8 As String = "SP_F8"
    ''' <summary>
    ''' SP_F9 follows the same pattern. F6 and F7 have no spool constants in this section.
    ''' </summary>
    Public Const SP_F9 As String = "SP_F9"
End Class
