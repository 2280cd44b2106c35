/*
 * Forwards the COM GratingChange event to one managed delegate and does nothing while
 * m_GratingChangeDelegate is null; the provider sets that delegate and stores its Advise cookie in
 * m_dwCookie.
 */
namespace ValsaVel
{
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using System.Runtime.InteropServices.ComTypes;

	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class _DAstGratingControlEvents_SinkHelper : _DAstGratingControlEvents
	{
		public _DAstGratingControlEvents_GratingChangeEventHandler m_GratingChangeDelegate = null;

		public int m_dwCookie = 0;

		internal _DAstGratingControlEvents_SinkHelper()
		{
		}

		public void GratingChange()
		{
			if (m_GratingChangeDelegate != null)
			{
				m_GratingChangeDelegate();
				return;
			}
		}
	}
}
