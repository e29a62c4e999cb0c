/*
 * Handles S3F17 carrier actions. s3f17 asks the engine library which object the action targets and
 * sends index 0 to s3f17_CarrierAction. That path decodes the action, runs Proceed With Carrier
 * for action index 11, answers S3F18 and, on success, may signal the load side.
 * S3F17_ProceedWithCarrier copies the attributes into a DshCar through DoS3F17Proc and
 * DoProceedWithCarrier, then registers the content-map substrates and sets the lot, substrate,
 * usage and location status variables.
 */
using System;

namespace PrinoRix
{
  class s3f17_proc
  {
    private static void OutLog(string str)
    {
      formMain.fm.OutLog(str + "\n");
    }
    public static void s3f17(UInt32 trid, ref DshEngClass.DSHMSG smsg)
    {
      int action_obj = DshEngClass.eng_lib.DshGetS3F17ActionObjectIndex(ref smsg);
      OutLog("  action_obj=" + action_obj);
      if( action_obj == 0)
      {
        s3f17_CarrierAction(trid, ref smsg);
      }
      else
      {
        s3f17_PodAction(trid, ref smsg);
      }
    }
    // Carrier
    public static void s3f17_CarrierAction(UInt32 trid, ref DshEngClass.DSHMSG smsg)
    {
      OutLog("  S3F17 : Carrier Action Control");

      int result = 0;
      int ack_count = 0;

      DshEngClass.DshCarActionRsp ack_info = new DshEngClass.DshCarActionRsp();
      DshEngClass.DshCarAction received_tx = new DshEngClass.DshCarAction();
      int ei = received_tx.decode(ref smsg);         
      if (ei == 0)
      {               
        disp_car_act_info.disp_DshCarAction(ref received_tx);
        result = formAckSet.get_ack_data (7);

        // Action index 11 runs Proceed With Carrier. Indexes 0 to 10 keep the ack code and do
        // nothing more, and any other index forces result 1. Carrier data is written before the
        // ack is built, so it is stored even when the configured code is nonzero.
        switch (received_tx.caction_index)
        {
          case 11:
            OutLog("  CA_ProcessWithCarrier()");
            S3F17_ProceedWithCarrier(ref received_tx);
            break;
          case 0:
            break;
          case 1:
            break;
          case 2:
            break;
          case 3:
            break;
          case 4:
            break;
          case 5:
            break;
          case 6:
            break;
          case 7:
            break;
          case 8:
            break;
          case 9:
            break;
          case 10:
            break;
          default:
            OutLog("  ??? action 不明");
            result = 1;
            break;
        }
        if (result != 0)
        {
          ack_count = 3;
        }
        ack_info = new DshEngClass.DshCarActionRsp(result);
        // A nonzero result yields three errors coded 1, 3 and 5 (i*2+1), with the texts err_text0
        // to err_text2.
        for (int i = 0; i < ack_count; i++)
        {
          ack_info.add_error((i * 2 + 1), "err_text" + i);
        }
      }
      else
      {
        result = 1;
        ack_count = 1;
        ack_info = new DshEngClass.DshCarActionRsp(result);
        // A decode failure sends a single error with code 99.
        ack_info.add_error(99, "Msg Format Error");
      }
      //    Secondary Message Sending
      DshEngClass.DshS3F18Response res = new DshEngClass.DshS3F18Response();
      ei = res.response(trid, ref ack_info);

      // The load side is signalled only after S3F18 is sent, only on success, and only while the
      // load state is waiting for the host or for carrier removal.
      if (result == 0)
      {
        int load_state = DshWpInfo.get_load_state();
        if (load_state == (int)formMain.CYCLE.CS_WAIT_FOR_HOST || load_state == (int)formMain.CYCLE.CS_WAIT_FOR_CARRIERREMOVED)
          DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_MSG_S3F17, 0, 0, IntPtr.Zero, IntPtr.Zero);
      }
      return;
    }
  // Proceed With Carrier
  public static void  S3F17_ProceedWithCarrier(ref DshEngClass.DshCarAction info)
  {
    //----- DshCarActionPara class => DshCar class
    int result = 0;
    int slot_count = 0;
    string carid = info.carid;        // carrier id
    // The carrier is read by its id, and its capacity is set from default_capacity before the
    // attributes are applied, so a capacity attribute (index 2 or 5) overrides it.
    DshEngClass.DshCar car_class = new DshEngClass.DshCar(carid);
    DshEngClass.DshSubst sub_class = new DshEngClass.DshSubst();

    //----- CARRIER class read
    car_class.get(carid);

    //----- default_capacity update
    car_class.capacity = info.default_capacity;

    //----- SET Carracter Value using S3F17 Proceed with Carrier
    OutLog("  s3f17 carid=" + carid);
    result = DoS3F17Proc(ref info, ref  car_class);

    slot_count = car_class.slot_count;
    // Attribute index 5 is the content map. Without it, the method returns after DoS3F17Proc has
    // stored the carrier, and no substrates or status variables are set.
    int pos = info.get_attr_pos(5);
    OutLog("  info.get_attr_pos(dsh_const.CA_ContentMap)=" + pos);
    if (pos < 0)
      return;

    // The number of slots is the smallest of slot_count and the three list lengths, with a null
    // list counting as 0. For example, slot_count 25 with 3 substrate ids, 3 lot ids and 25 slots
    // gives 3.
    slot_count = Math.Min(slot_count, ListLength(info.list[pos].content_map.subst_list));
    slot_count = Math.Min(slot_count, ListLength(info.list[pos].content_map.lotid_list));
    slot_count = Math.Min(slot_count, ListLength(car_class.slot_list));

    for (int i = 0; i < slot_count; i++)
    {
      string sub_id = info.list[pos].content_map.subst_list[i];

      sub_class = new DshEngClass.DshSubst(sub_id);                           // create SUBSTRATE CLASS
      result = sub_class.get(sub_id);                                           // read from database
      // A nonzero result from get means the substrate was not found, so a new id is allocated
      // before the lot id is stored.
      if (result != 0)
      {
        sub_class.alloc_id(sub_id);                                       // none, make new
      }
      sub_class.lot_id = info.list[pos].content_map.lotid_list[i];          // pickup lot_id
      sub_class.set();                                                          // write to database
 
      // SET SUBSTRATE ID TO CARRIER CLASS
      car_class.slot_list[i].mid = sub_id;
    }

    // PROCESS JOB CLASS
    DshEngClass.DshSV sv;
    // The first lot id and the first substrate id of the content map become the lot and substrate
    // status variables.
    if (ListLength(info.list[pos].content_map.lotid_list) > 0)
    {
      sv = new DshEngClass.DshSV(eng_id.SV_LotId);
      sv.set_value(info.list[pos].content_map.lotid_list[0]);
    }

    if (ListLength(info.list[pos].content_map.subst_list) > 0)
    {
      sv = new DshEngClass.DshSV(eng_id.SV_SubstID);
      sv.set_value(info.list[pos].content_map.subst_list[0]);
    }

    pos = info.get_attr_pos(10);
    if (pos >= 0)
    {
      sv = new DshEngClass.DshSV(eng_id.SV_CarUsage);
      sv.set_value(info.list[pos].usage);
    }
    pos = info.get_attr_pos(6);
    if (pos >= 0)
    {
      sv = new DshEngClass.DshSV(eng_id.SV_CarLocation);
      sv.set_value(info.list[pos].location);
    }

    // The carrier is stored a second time so that the substrate ids placed in its slots are saved.
    car_class.set();

    OutLog("  check_state-1 ");
  }
  public static int DoS3F17Proc(ref DshEngClass.DshCarAction info, ref DshEngClass.DshCar car_class)
  {
    //----- DshCarActionPara class => DshCar class
    int result = 0;
    int i;

    // DoProceedWithCarrier returns 0 for every attribute index, so all attributes are applied and
    // car_class.set() runs.
    for (i = 0; result == 0 && i < info.count; i++)
    {
      result |= DoProceedWithCarrier(ref info, ref info.list[i], ref car_class);
    }

    if (result == 0)          // Error? 
    {
      car_class.set();        // write
    }
    return result;
  }

  public static int DoProceedWithCarrier(ref DshEngClass.DshCarAction info, ref DshEngClass.DshCarActionPara pinfo, ref DshEngClass.DshCar car_class)
  {
    int result = 0;
    // Indexes 1, 7 and 9 change nothing. Index 2 or 5 sets capacity, 3 access status, 4 id status,
    // 6 location, 8 map status and 10 usage; any other index is ignored.
    switch (pinfo.attr_index)
    {
      case 1:
        return 0;     // ignore

      // CARRIER AVAILABLE
      case 2:
        car_class.capacity = pinfo.capacity;
        break;

      // CARRIER ACCESS MODE
      case 3:
        car_class.acc_status = pinfo.access_status;
        break;

      // CARRIER ID STATUS
      case 4:
        car_class.id_status = pinfo.id_status;
        break;

      // CONTENT MAP
      case 5:
        car_class.capacity = pinfo.capacity;
        OutLog("  Do_ProceedWithCarrier capacity=" + car_class.capacity);
        // Only slots present in all four sources are added: capacity 25 with 25 slot ids but 2 lot
        // ids and 2 substrate ids adds 2 slots. Each slot's state is copied from its slot id
        // value.
        int map_count = Math.Min(pinfo.capacity, ListLength(pinfo.slot_map.slotid_list));
        map_count = Math.Min(map_count, ListLength(pinfo.content_map.lotid_list));
        map_count = Math.Min(map_count, ListLength(pinfo.content_map.subst_list));
        for (int i = 0; i < map_count; i++)
        {
          DshEngClass.DshCarSlot sl_class = new DshEngClass.DshCarSlot(pinfo.slot_map.slotid_list[i],
                                           pinfo.content_map.lotid_list[i],
                                           pinfo.content_map.subst_list[i],
                                           pinfo.location);
          sl_class.state = pinfo.slot_map.slotid_list[i];
          car_class.add(sl_class);
        }
        break;

      // CARRIER LOCATION
      case 6:
        car_class.location = pinfo.location;
        break;

      //----- MAP REGISTRATION
      case 7:
        return 0;

      // MAPPING STATUS
      case 8:
        car_class.map_status = pinfo.map_status;
        break;

      case 9:
        break;

      // CARRIER TYPE
      case 10:
        car_class.usage = pinfo.usage;
        break;
    }

    return result;
  }

  public static void s3f17_PodAction(UInt32 trid, ref DshEngClass.DSHMSG smsg)
  {
  }

  private static int ListLength(System.Collections.ICollection items)
  {
    // A null list counts as empty, so the Math.Min bounds never index into a missing list.
    return items == null ? 0 : items.Count;
  }

  static int PodActionProc(ref DshEngClass.TPACT_INFO info)
  {
    int result = 0;

    return result;
  }
  }
}
