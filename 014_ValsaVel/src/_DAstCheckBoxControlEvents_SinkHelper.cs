/*
 * Forwards the COM Click event to one managed delegate: Click calls m_ClickDelegate when it is set
 * and returns without action when it is null, while m_dwCookie starts at zero.
 */
namespace ValsaVel
{
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using System.Runtime.InteropServices.ComTypes;

	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class _DAstCheckBoxControlEvents_SinkHelper : _DAstCheckBoxControlEvents
	{
		public _DAstCheckBoxControlEvents_ClickEventHandler m_ClickDelegate = null;

		public int m_dwCookie = 0;

		internal _DAstCheckBoxControlEvents_SinkHelper()
		{
		}

		public void Click()
		{
			if (m_ClickDelegate != null)
			{
				m_ClickDelegate();
				return;
			}
		}
	}
}
