/*
 * Forwards the COM SelChange event to one managed delegate: SelChange calls m_SelChangeDelegate
 * when it is set and does nothing when it is null, and m_dwCookie holds the cookie the provider
 * gets from Advise.
 */
namespace ValsaVel
{
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using System.Runtime.InteropServices.ComTypes;

	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class _DAstComboTableControlEvents_SinkHelper : _DAstComboTableControlEvents
	{
		public _DAstComboTableControlEvents_SelChangeEventHandler m_SelChangeDelegate = null;

		public int m_dwCookie = 0;

		internal _DAstComboTableControlEvents_SinkHelper()
		{
		}

		public void SelChange()
		{
			if (m_SelChangeDelegate != null)
			{
				m_SelChangeDelegate();
				return;
			}
		}
	}
}
