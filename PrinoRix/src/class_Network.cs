namespace PrinoRix
{
	class class_Network
	{
		public int ip_count;            // IPv4 アドレス数（ホスト部のみ）
		public string[] ip_list;        // IPv4 アドレス
		public string host_name = "";	// ホスト名

		//------------------------

		public class_Network()			// コンストラクタ
		{
			int address_count = 0;

			// ホスト名を取得
			host_name = System.Net.Dns.GetHostName();

			// IP アドレスの一覧を取得
			System.Net.IPHostEntry host_entry = System.Net.Dns.GetHostEntry(host_name);
			System.Net.IPAddress[] host_address = System.Net.Dns.GetHostAddresses(host_name);

			// The count and the addresses both come from GetHostEntry.
			address_count = host_entry.AddressList.Length;

			if (address_count > 0) {
				ip_list = new string[address_count];

				for (int i = 0; i < address_count; i++) {
					if (host_entry.AddressList[i].AddressFamily == System.Net.Sockets.AddressFamily.InterNetwork) {
						// Only IPv4 addresses are kept, so ip_count can be smaller than
						// ip_list.Length and entries past it stay null.
						ip_list[ip_count++] = host_entry.AddressList[i].ToString();
					}
				}
			}
		}
	}
}
