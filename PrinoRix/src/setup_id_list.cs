using System;

namespace PrinoRix
{
  class setup_id_list
  {
    public static int setup_al_list(PrilavelIdList id_list)
    {
      // The list is emptied first, so a failed count leaves it empty and 0 is returned.
      id_list.init_list(0, 0, 0);
      DshEngClass.DshAlarm al_class = new DshEngClass.DshAlarm();
      int cnt = al_class.id_count;
      if (cnt <= 0)
      {
        return 0; // error
      }
      // The list is sized to the reported count before the IDs and names are read into it.
      id_list.init_list(cnt, 0, cnt);
      al_class.get_id_list(id_list.id_list, id_list.name_list, cnt);

      return id_list.get_id_count();
    }

    public static int setup_ce_list(PrilavelIdList id_list)
    {
      // delete list
      id_list.init_list(0, 0, 0);

      //DshEngClass.DshCE class generation and ID count acquisition
      DshEngClass.DshCE ce_class = new DshEngClass.DshCE();
      // A count of zero or less returns 0 and leaves the list empty.
      int cnt = ce_class.id_count;
      if (cnt <= 0)
      {
        return 0;      // error
      }

      //Memory Allocation 
      id_list.init_list(cnt, 0, cnt);

      //read CE IDs
      ce_class.get_id_list(id_list.id_list, id_list.name_list, cnt);
      return id_list.get_id_count(); ;
    }
    // setup main CEID ComboBox
    public static void setup_cb_items(System.Windows.Forms.ComboBox cb, PrilavelIdList list)
    {
      cb.Items.Clear();

      // when ID count is more than 0, setup ID
      // when no ID, display no item 
      if (list.get_id_count() > 0)
      {
        for (int i = 0; i < list.get_id_count(); i++)
        {
          cb.Items.Add(list.get_name(i));
        }
        // The first entry is selected so the box always has a current choice when IDs exist.
        cb.SelectedIndex = 0;
      }
      else
      {
        // With no IDs a placeholder text is shown instead of a selection.
        cb.Text = "(----)";
      }
    }

  }
}
