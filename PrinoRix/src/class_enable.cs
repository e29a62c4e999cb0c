/*
 * Provides a static enable_start method whose body is empty.
 */
using DshEngClass;

namespace PrinoRix
{
	class class_enable
	{
		public static void enable_start()  {
		}
	}
}
