/*
 * Holds three tables (numeric ids, string ids and names) that are sized by init_list and accessed
 * by index through bounds-checked getters and setters and first-match linear searches. The name
 * and numeric id tables are linked only by position: get_id_by_name finds a name's index and reads
 * the numeric id at that same index, and get_name_by_id does the reverse. Reads out of range
 * return UInt32.MaxValue or an empty string, and writes out of range are ignored.
 */
using System;

namespace PrinoRix
{
    public class PrilavelIdList
    {
        /// <summary>
        /// Each count, not the array length, is the bound that every access and search uses; with a
        /// size of 0 the array stays null.
        /// </summary>
        int id_count;
        public UInt32[] id_list;

        int str_id_count;
        public string[] str_id_list;

        int name_count;
        public string[] name_list;

        /// <summary>
        /// With this constructor every count is 0, so each get returns its not-found value and each
        /// search returns -1 until init_list is called.
        /// </summary>
        public PrilavelIdList()
        {
        }

        public PrilavelIdList(int id_size, int str_id_size, int name_size)
        {
            init_list(id_size, str_id_size, name_size);
        }

        ~PrilavelIdList()
        {
        }

        /// <summary>
        /// A later call with a positive size replaces that array and drops its contents, while a
        /// size of 0 keeps the old array but hides it behind a count of 0.
        /// </summary>
        public void init_list(int id_size, int str_id_size, int name_size)
        {
            id_count = id_size;
            if(id_size > 0)
                id_list = new UInt32[id_size];

            str_id_count = str_id_size;
            if (str_id_size > 0)
                str_id_list = new string[str_id_size];

            name_count = name_size;
            if (name_size > 0)
                name_list = new string[name_size];
        }

        /// <summary>
        /// Bounds are checked against the count of the array that is read or written.
        /// </summary>
        bool ck_i(int i, int count)
        {
            // The count itself is out of range, so a count of 3 accepts only 0 to 2.
            if(i < 0 || i >= count)
            {
                return false;
            }
            return true;
        }
        public void set_id(int i, UInt32 id)
        {
            if (!ck_i(i, id_count)) return;
            id_list[i] = id;
        }
        public void set_id(int i, string id)
        {
            if (!ck_i(i, str_id_count)) return;
            str_id_list[i] = id;
        }
        public UInt32 get_id(int i)
        {
            if (!ck_i(i, id_count)) return UInt32.MaxValue ;
            return id_list[i];
        }
        public string get_str_id(int i)
        {
            if (!ck_i(i, str_id_count)) return "";
            return str_id_list[i];
        }
        public void set_name(int i, string name)
        {
            if (!ck_i(i, name_count)) return;
            name_list[i] = name;
        }
        public string get_name(int i)
        {
            if (!ck_i(i, name_count)) return "";
            return name_list[i];
        }

        public int search_id(uint id)
        {
            // Returns the lowest matching index when ids repeat; slots that were never set hold 0.
            for(int i = 0; i != id_count; i++)
            {
                if (id_list[i] == id) return i;
            }
            return -1;
        }
        public int search_str_id(string id)
        {
            for(int i = 0; i != str_id_count; i++)
            {
                // String == compares by value, and a slot that was never set is null.
                if (str_id_list[i] == id) return i;
            }
            return -1;
        }
        public int search_name(string name)
        {
            for(int i = 0; i != name_count; i++)
            {
                if (name_list[i] == name) return i;
            }
            return -1;
        }

        public UInt32 get_id_by_name(string name)
        {
            // A name missing from the list gives -1, which ck_i rejects; a name at index 4 with an
            // id_count of 3 also falls through.
            int index = search_name(name);
            if (ck_i(index, id_count)) return id_list[index];
            // UInt32.MaxValue is the same not-found value get_id uses.
            return UInt32.MaxValue;
        }
        public string get_name_by_id(UInt32 id)
        {
            // The found index must also lie inside name_count, or the empty string is returned.
            int index = search_id(id);
            if (ck_i(index, name_count)) return name_list[index];
            return "";
        }

        public int get_id_count()
        {
            return id_count;
        }
    }
}
