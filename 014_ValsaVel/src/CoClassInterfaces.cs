using System;
using System.Runtime.InteropServices;

namespace ValsaVel
{
    // Interop declarations that the coclasses and event providers of this folder name but no file held:
    // the coclass interfaces, the *_Event interfaces, and the event dispinterfaces that have no _DAst twin.

    /// <summary>
    /// Coclass interfaces: each is the default dispatch interface of its control plus its events, and
    /// carries the default interface's IID.
    /// </summary>
    [ComImport, Guid("17E26038-9908-4532-9B64-FF56752EDDB5"), CoClass(typeof(AstOCXGridClass))]
    public interface AstOCXGrid : _DAstOCXGrid, _DAstOCXGridEvents_Event { }

    [ComImport, Guid("1DCFA644-9428-44B4-930D-CB1ABA8BD352"), CoClass(typeof(AstWeldControlClass))]
    public interface AstWeldControl : _DAstWeldControl, _DAstWeldControlEvents_Event { }

    [ComImport, Guid("4076768B-993C-48DC-9017-D6BA682946A2"), CoClass(typeof(AstComboProfileClass))]
    public interface AstComboProfile : _DAstProfileControl, _DAstProfileControlEvents_Event { }

    [ComImport, Guid("30E1DC7A-6136-4898-8D30-9087D945DFF0"), CoClass(typeof(AstControlsClass))]
    public interface AstControls : _DAstBitmapControl, _DAstBitmapControlEvents_Event { }

    [ComImport, Guid("6BBA2602-9BD8-4306-B5BB-4CB6CE026B68"), CoClass(typeof(AstGratingControlClass))]
    public interface AstGratingControl : _DAstGratingControl, _DAstGratingControlEvents_Event { }

    [ComImport, Guid("9828613E-D802-4FEE-BA18-0D7043745142"), CoClass(typeof(AstMaterialControlClass))]
    public interface AstMaterialControl : _DAstMaterialControl, _DAstMaterialControlEvents_Event { }

    [ComImport, Guid("D57D8CBF-5EB6-4DB8-B774-C754416C016F"), CoClass(typeof(AstModelRoleControlClass))]
    public interface AstModelRoleControl : _DAstModelRoleControl, _DAstModelRoleControlEvents_Event { }

    [ComImport, Guid("AFCE4983-3953-4A53-9B59-3B5CEDC8D56B"), CoClass(typeof(LabelDesignerClass))]
    public interface LabelDesigner : _DLabelDesigner, _DLabelDesignerEvents_Event { }

    [ComImport, Guid("5863B4CA-A423-468F-8BDF-B56EFCD3EAA3"), CoClass(typeof(LabelDesignerShapeClass))]
    public interface LabelDesignerShape : _DLabelDesignerShape, _DLabelDesignerShapeEvents_Event { }

    /// <summary>
    /// Event dispinterfaces named by a sink helper (the bitmap one also by AstControlsClass's
    /// ComSourceInterfaces) with no members that the control is known to fire. The IIDs are the ones
    /// the event providers look up.
    /// </summary>
    [ComImport, Guid("DB4BE0F4-7497-4D83-A271-2B1DA3C20F6E"), TypeLibType(4096), InterfaceType(2)]
    public interface _DAstBitmapControlEvents { }

    [ComImport, Guid("A2364219-F660-49EB-86F5-20F66863556B"), TypeLibType(4096), InterfaceType(2)]
    public interface _DPelnelinStaticPromptEvents { }

    [ComImport, Guid("76EE5972-6E6B-44AD-B0D7-5AB53AD7379A"), TypeLibType(4096), InterfaceType(2)]
    public interface _DLabelDesignerShapeEvents { }

    /// <summary>
    /// Event interfaces of the controls. Each pairs a source dispinterface with the provider that
    /// connects to it; the runtime calls the provider's add_X/remove_X methods by name. They declare no
    /// C# events, because the providers' add_X/remove_X methods cannot implement one.
    /// </summary>
    [ComVisible(false), TypeLibType(16), ComEventInterface(typeof(_DAstOCXGridEvents), typeof(_DPelnelinOCXGridEvents_EventProvider))]
    public interface _DAstOCXGridEvents_Event { }

    [ComVisible(false), TypeLibType(16), ComEventInterface(typeof(_DAstWeldControlEvents), typeof(_DPelnelinWeldControlEvents_EventProvider))]
    public interface _DAstWeldControlEvents_Event { }

    [ComVisible(false), TypeLibType(16), ComEventInterface(typeof(_DAstModelRoleControlEvents), typeof(_DPelnelinModelRoleControlEvents_EventProvider))]
    public interface _DAstModelRoleControlEvents_Event { }

    [ComVisible(false), TypeLibType(16), ComEventInterface(typeof(_DAstBitmapControlEvents), typeof(_DPelnelinBitmapControlEvents_EventProvider))]
    public interface _DAstBitmapControlEvents_Event { }

    [ComVisible(false), TypeLibType(16), ComEventInterface(typeof(_DAstProfileControlEvents), typeof(_DAstProfileControlEvents_EventProvider))]
    public interface _DAstProfileControlEvents_Event { }

    [ComVisible(false), TypeLibType(16), ComEventInterface(typeof(_DAstGratingControlEvents), typeof(_DAstGratingControlEvents_EventProvider))]
    public interface _DAstGratingControlEvents_Event { }

    [ComVisible(false), TypeLibType(16), ComEventInterface(typeof(_DAstMaterialControlEvents), typeof(_DAstMaterialControlEvents_EventProvider))]
    public interface _DAstMaterialControlEvents_Event { }

    [ComVisible(false), TypeLibType(16), ComEventInterface(typeof(_DAstCheckBoxControlEvents), typeof(_DAstCheckBoxControlEvents_EventProvider))]
    public interface _DAstCheckBoxControlEvents_Event { }

    [ComVisible(false), TypeLibType(16), ComEventInterface(typeof(_DAstComboTableControlEvents), typeof(_DAstComboTableControlEvents_EventProvider))]
    public interface _DAstComboTableControlEvents_Event { }

    [ComVisible(false), TypeLibType(16), ComEventInterface(typeof(_DAstUnitControlEvents), typeof(_DAstUnitControlEvents_EventProvider))]
    public interface _DAstUnitControlEvents_Event { }

    [ComVisible(false), TypeLibType(16), ComEventInterface(typeof(_DBoltStandardsEvents), typeof(_DBoltStandardsEvents_EventProvider))]
    public interface _DBoltStandardsEvents_Event { }

    [ComVisible(false), TypeLibType(16), ComEventInterface(typeof(_DLabelDesignerEvents), typeof(_DLabelDesignerEvents_EventProvider))]
    public interface _DLabelDesignerEvents_Event { }

    [ComVisible(false), TypeLibType(16), ComEventInterface(typeof(_DLabelDesignerShapeEvents), typeof(_DLabelDesignerShapeEvents_EventProvider))]
    public interface _DLabelDesignerShapeEvents_Event { }

    [ComVisible(false), TypeLibType(16), ComEventInterface(typeof(_DPelnelinStaticPromptEvents), typeof(_DPelnelinStaticPromptEvents_EventProvider))]
    public interface _DPelnelinStaticPromptEvents_Event { }
}
