/*
 * Keeps up to size unmanaged pointers in a first-in first-out ring. put and get share one lock,
 * and clear (also run on finalization) frees every pointer still held with Marshal.FreeCoTaskMem.
 */
using System;
using System.Runtime.InteropServices;

namespace PrinoRix
{
	public class DshList			// 排他用 オブジェクト
	{
		private int size;				// list サイズ
		private int count;				// list に登録済のデータ数
		private IntPtr[] list;			// ptr list
		private int pptr;				// put 用 index
		private int gptr;				// get 用 index
		private object syncObject = new object();

		//------------------------
		public DshList(int size)		// コンストラクタ
		{
			this.size = size;
			Array.Resize(ref list, size);
		}

		~DshList()
		{
			clear();
		}

		// メッセージ登録
		public int put(IntPtr ptr)
		{
			int r = 0;

			lock (syncObject) {
				if (count < size) {
					// Wraps the write index. With size 3, after three puts and one get, the fourth
					// put stores at index 0.
					if (pptr >= size) {
						pptr = 0;
					}

					list[pptr++] = ptr;
					count++;
				}
				else {
					// -1 means the list is full. The pointer is not stored and stays with the
					// caller.
					r = -1;
				}
			}

			return r;
		}

		// 登録済のデータ数
		public int get_count()
		{
			lock (syncObject) {
				return count;
			}
		}

		// メッセージ取得
		public IntPtr get()
		{
			IntPtr ptr = IntPtr.Zero;

			lock (syncObject) {
				if (count > 0) {
					if (gptr >= size) {
						gptr = 0;
					}

					ptr = list[gptr++];

					count--;
				}
			}

			return ptr;
		}

		// list の解放処理
		public void clear()
		{
			while (count > 0) {
				IntPtr ptr = get();
				if (ptr != IntPtr.Zero) {
					Marshal.FreeCoTaskMem(ptr);		// 取得したポインターを開放する
				}
			}
		}
	}
}
