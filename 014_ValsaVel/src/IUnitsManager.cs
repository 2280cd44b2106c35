/*
 * Declares the managed view of a COM units manager, so .NET code can read and change the unit for
 * each kind of quantity and open its modal dialogs. Every member is InternalCall with no body.
 * Each call is therefore forwarded by the runtime to the native object behind the interface, and
 * no managed state is kept here. The quantities come in get/set pairs, one pair per kind, each
 * taking an IUnit argument. A family of doModal calls differs only in its caption and page
 * arguments.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ValsaVel
{
    /// <summary>
    /// No InterfaceType attribute is given, so the runtime treats this as a dual interface and may
    /// call through the vtable. The members must stay in this exact order, and the Guid must match
    /// the native interface, or calls land in the wrong native slot.
    /// </summary>
    [ComImport]
    [Guid("27269DEB-3977-4F06-854C-A10027B56783")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IUnitsManager
    {
        /// <summary>
        /// The property is typed as int rather than bool, so the raw integer crosses to the native
        /// side with no true/false conversion.
        /// </summary>
        [DispId(1)]
        int UseRegionalSettings
        {
            // Getter and setter share DispId 1, as a COM property get/put pair does, so late-bound
            // callers reach both through one ID.
            [DispId(1)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            // The In attribute marks the assigned value as one-way input to the native object;
            // nothing is marshaled back.
            [DispId(1)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// Like every get/set method here, this returns nothing and takes the IUnit as an In
        /// parameter marshaled as a COM interface pointer. The caller supplies the IUnit object and
        /// has to inspect that object to see any outcome.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void getUnitOfDistance([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void setUnitOfDistance([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void getUnitOfWeight([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void setUnitOfWeight([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void getUnitOfAngle([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void setUnitOfAngle([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        /// <summary>
        /// This is the argument-free member of the doModal family. DispId 8 sits between the angle
        /// pair and the area pair, so IDs are not grouped by kind and each must be kept as
        /// declared.
        /// </summary>
        [DispId(8)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void doModal();

        [DispId(9)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void getUnitOfArea([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void setUnitOfArea([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void getUnitOfVolume([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(12)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void setUnitOfVolume([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(13)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void getUnitOfDistanceGUI([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(14)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void setUnitOfDistanceGUI([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(15)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void getUnitOfForce([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(16)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void setUnitOfForce([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(17)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void getUnitOfMoment([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(18)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void setUnitOfMoment([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(19)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void getUnitOfWeightPerDistance([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(20)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void setUnitOfWeightPerDistance([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(21)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void getUnitOfAreaPerDistance([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(22)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void setUnitOfAreaPerDistance([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        /// <summary>
        /// The caption is marshaled as a BSTR, so the managed string is copied into a native BSTR
        /// for the call, and a null string goes across as a null BSTR.
        /// </summary>
        [DispId(23)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void doModalWithCaption([MarshalAs(UnmanagedType.BStr)][In] string caption);

        /// <summary>
        /// The eFirstPage value is passed by value as its underlying integer. ComAliasName only
        /// records the type-library name and does not change marshaling.
        /// </summary>
        [DispId(24)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void doModalWithChooseFirstPage([In][ComAliasName("ASTCONTROLSLib.eFirstPage")] eFirstPage firstPageNo);

        [DispId(25)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void doModalUnitPage([In][ComAliasName("ASTCONTROLSLib.eFirstPage")] eFirstPage pageNo);

        /// <summary>
        /// pagesSelection is a plain int whose valid values are decided by the native object. page
        /// has no In attribute, but as a value type passed by value it still travels one way.
        /// </summary>
        [DispId(26)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void doModalUnitPages([In] int pagesSelection, [ComAliasName("ASTCONTROLSLib.eFirstPage")] eFirstPage page);

        [DispId(27)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void doModalWithCaptionUnitPages([MarshalAs(UnmanagedType.BStr)][In] string caption, [In] int pagesSelection, [ComAliasName("ASTCONTROLSLib.eFirstPage")] eFirstPage page);

        [DispId(28)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void getUnitOfStress([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(29)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void setUnitOfStress([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(30)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void getUnitOfSectionModulus([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(31)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void setUnitOfSectionModulus([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(32)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void getUnitOfMomentInertia([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(33)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void setUnitOfMomentInertia([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(34)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void getUnitOfDistanceHeight([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);

        [DispId(35)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void setUnitOfDistanceHeight([MarshalAs(UnmanagedType.Interface)][In] IUnit retval);
    }
}
