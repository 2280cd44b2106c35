/*
 * Forwards the COM ValueChanged event to m_ValueChangedDelegate when it is set and ignores it
 * otherwise; m_dwCookie keeps the cookie the provider needs to unadvise this sink.
 */
namespace ValsaVel
{
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using System.Runtime.InteropServices.ComTypes;

	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class _DAstUnitControlEvents_SinkHelper : _DAstUnitControlEvents
	{
		public _DAstUnitControlEvents_ValueChangedEventHandler m_ValueChangedDelegate = null;

		public int m_dwCookie = 0;

		internal _DAstUnitControlEvents_SinkHelper()
		{
		}

		public void ValueChanged()
		{
			if (m_ValueChangedDelegate != null)
			{
				m_ValueChangedDelegate();
				return;
			}
		}
	}
}
