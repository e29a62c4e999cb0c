using System;

namespace PrinoRix
{
    /// <summary>
    /// Fixed-size lookup with parallel arrays of numeric ids, string ids and names sharing one
    /// index.
    /// </summary>
    public class PrilavelIdList
    {
        int id_count;
        public UInt32[] id_list;

        int str_id_count;
        public string[] str_id_list;

        int name_count;
        public string[] name_list;

        public PrilavelIdList()
        {
        }

        /// <summary>
        /// Sizes are fixed here; nothing grows the arrays later.
        /// </summary>
        public PrilavelIdList(int n1, int n2, int n3)
        {
            init_list(n1, n2, n3);
        }

        ~PrilavelIdList()
        {
        }

        /// <summary>
        /// A count of zero or less leaves that array unallocated, so it stays null or keeps its
        /// previous contents.
        /// </summary>
        public void init_list(int n1, int n2, int n3)
        {
            id_count = n1;
            if(n1 > 0)
                id_list = new UInt32[n1];

            str_id_count = n2;
            if (n2 > 0)
                str_id_list = new string[n2];

            name_count = n3;
            if (n3 > 0)
                name_list = new string[n3];
        }

        /// <summary>
        /// Bounds are checked against the count of the array that is read or written.
        /// </summary>
        bool ck_i(int i, int count)
        {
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
            // Out of range gives UInt32.MaxValue, which cannot be told apart from a stored id of
            // that value.
            if (!ck_i(i, id_count)) return UInt32.MaxValue ;
            return id_list[i];
        }
        public string get_str_id(int i)
        {
            if (!ck_i(i, str_id_count)) return "";
            return str_id_list[i];
        }
        public void set_name(int i, string id)
        {
            if (!ck_i(i, name_count)) return;
            name_list[i] = id;
        }
        public string get_name(int i)
        {
            if (!ck_i(i, name_count)) return "";
            return name_list[i];
        }

        /// <summary>
        /// Linear scan returning the first match, so duplicates after it are never found; -1 means
        /// no match.
        /// </summary>
        public int search_id(uint id)
        {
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
            int b = search_name(name);
            if (ck_i(b, id_count)) return id_list[b];
            // UInt32.MaxValue is the same not-found value get_id uses.
            return UInt32.MaxValue;
        }
        public string get_name_by_id(UInt32 id)
        {
            int b = search_id(id);
            // The id's index is reused in name_list, so both arrays must be filled in the same
            // order.
            if (ck_i(b, name_count)) return name_list[b];
            return "";
        }

        public int get_id_count()
        {
            return id_count;
        }
    }
}
