/*
 * Handles an S16F17 process-job dequeue and always ends by displaying and sending an S16F18 reply.
 * When the request lists ids, each is deleted in turn. Failures record the id's position as the
 * code and the id as the text, and successes go to ok_prjid. An empty list instead deletes every
 * job that get_id_list returns. Both paths then build the reply from the collected ids and errors.
 */
using DshEngClass;
using ValreTec;

namespace PrinoRix
{
    class s16f17_proc
    {
        static private void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        static public void s16f17(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S16F17 : PRJob Dequeue");
            DshS16MultiPrjRsp rp;
            DshPrjIdList pid = new DshPrjIdList();

            int err_count = 0;
            int ack_c16 = 0;
            // These arrays start with 256 slots and are grown below when the request lists more
            // ids.
            int[] err_code = new int[256];
            string[] err_str = new string[256];
            int prjid_count = 0;
            string[] ok_prjid = new string[256];

		int ei = pid.decode(ref smsg);

		if (ei == 0)
                {
                    disp_prj_info.disp_DshPrjIdList(ref pid);
                    if (pid.count > 0)
                    {
                        // For example, a request with 300 ids replaces all three arrays with
                        // 300-slot ones, so one slot per id is always available.
                        if (pid.count > err_code.Length)
                        {
                            err_code = new int[pid.count];
                            err_str = new string[pid.count];
                            ok_prjid = new string[pid.count];
                        }
                        for (int i = 0; i < pid.count; i++)
                        {
                            DshPrj dp = new DshPrj();
                            ei = dp.delete(pid.list[i]);
                            if (ei < 0)
                            {
                                // The code is the id's position in the request, so a failure on
                                // the third id records code 2.
                                err_code[err_count] = i;
                                err_str[err_count] = pid.list[i];
                                err_count++;

                            }
                            else 
                            {
                                ok_prjid[prjid_count++] = pid.list[i];
                            }
                        }
                        // formAckSet is consulted only when every delete succeeded; if any failed,
                        // ack_c16 stays 0.
                        if (err_count == 0) 
                        {
                            ack_c16 = formAckSet.get_ack_data(graph_com_info.GRAPH_MULTI_PRJ_DEL);
                            if (ack_c16 == 0)
                            {
                                // Writes slot 0, which is free because err_count was 0, to add one
                                // sample error, code 5 with TestError.
                                err_count = 1;
                                err_code[0] = 5;
                                err_str[0] = "TestError";
                            }
                        }
                        // This reply object is replaced at the rebuild further down, which adds
                        // the same ids and errors again. The message that is sent therefore
                        // carries each of them once.
                        rp = new DshS16MultiPrjRsp(ack_c16);
                        OutLog("**** err_count=" + err_count.ToString());
                        if (err_count > 0)
                        {
                            for(int i=0; i<err_count; i++) 
                            {
                                rp.add_error(err_code[i], err_str[i]);
                            }
                        }
                        for(int i=0; i<prjid_count; i++) 
                        {
                            rp.prjid += ok_prjid[i];
                        }
                    }
                    else 
                    {
                        OutLog("  delete all prj");
			DshPrj tp = new DshPrj();
                        string[] id_list = new string[256];
                        string[] name_list = new string[256];
                        int j, count;
                        // get_id_list returns how many ids it wrote, with room for 256, which
                        // matches the capacity of the error and success arrays.
                        count = tp.get_id_list(id_list, name_list, 256);
                        for(j=0; j<count; j++) 
                        {
                            ei = tp.delete(id_list[j]);
                            if (ei < 0)
                            {
                                // Every failure on this path uses code 1, with the job id as the
                                // text.
                                err_code[err_count] = 1;
                                err_str[err_count++] = id_list[j];
                            }
                            else 
                            {
                                ok_prjid[prjid_count++] = id_list[j];
                            }
                        }
                        if (err_count == 0) 
                        {
                            // The acknowledge code is 1 only when no delete failed, and formAckSet
                            // is not consulted. With no jobs at all, count is 0 and the reply
                            // carries code 1 and empty lists.
                            ack_c16 = 1;
                        }
                    }
                    // Rebuilt here for both the listed and the delete-all paths from the final
                    // counts and arrays.
                    rp = new DshS16MultiPrjRsp(ack_c16);
     
        	   for(int i=0; i<prjid_count; i++) 
                     {
                         rp.prjid += ok_prjid[i];
                     }

                    for(int i=0; i<err_count; i++) 
                    {
                        rp.add_error(err_code[i], err_str[i]);
                    }

                }
                else
                {
                    OutLog("  !! S16F17 decode error");
                    // The decode failure path sends code 0 with one error, code 5 and decode
                    // error.
                    ack_c16 = 0;
                    err_count = 1;
                    rp = new DshS16MultiPrjRsp(ack_c16);
                    rp.add_error(5, "decode error");
                }
        	// The reply is displayed before it is sent, on every path, including after a decode
        	// failure.
        	disp_prj_info.disp_DshS16MultiPrjRsp(graph_prj_info.GRAPH_PRJID_LIST_RSP_DISP, ref rp);
                DshS16F18Response rsp = new DshS16F18Response();
                rsp.response(trid, rp);
        }
    }
}
