' Builds geometry objects and joint roles for the rest of the program. The geometry helpers each
' create a new COM point, vector, line segment or line, either from coordinates or from an
' existing object. Initialise must run first, because it stores the joint in shared state. Every
' ConstructRole overload creates its role through that stored joint, and the Joint property hands
' the same joint to other code in this assembly. The overloads that take attribute codes first
' call the base ConstructRole, which may write a fixed list of edit flags, and then set each named
' code to the opposite of AllEditable.
Imports d = DSCGEOMCOMLib
Imports a = AstSTEELAUTOMATIONLib

''' <summary>
''' Every member is Shared, so callers use the class without an instance. Its only mutable state is
''' the joint kept in m_Joint.
''' </summary>
Public Class ConstructionHelpers

    ''' <summary>
    ''' These are the only two values written into Role.Attribute in this class: 0 for read-only and
    ''' 1 for editable. The overloads that take attribute codes choose between them from
    ''' AllEditable.
    ''' </summary>
    Private Const ATTRIBUTE_READ_ONLY As Integer = 0
    Private Const ATTRIBUTE_ALLOW_EDIT As Integer = 1

    ''' <summary>
    ''' Shared by all callers, so each ConstructRole call uses the joint from the most recent
    ''' Initialise. It stays Nothing until Initialise runs, and ConstructRole uses it without
    ''' checking.
    ''' </summary>
    Private Shared m_Joint As a.Joint

    ''' <summary>
    ''' Friend, so only code in this assembly can replace the joint. A second call overwrites the
    ''' stored reference, and roles created after it go to the new joint. Passing Nothing is
    ''' accepted here, but the next ConstructRole call then fails at CreateRole.
    ''' </summary>
    Friend Shared Sub Initialise(ByVal JointObject As a.Joint)
        m_Joint = JointObject
    End Sub

    ''' <summary>
    ''' The joint stored by Initialise, for the other helpers of this assembly.
    ''' </summary>
    Friend Shared ReadOnly Property Joint() As a.Joint
        Get
            ' Returns Nothing until Initialise has run, so callers in this assembly that read it
            ' early must handle that.
            Return m_Joint
        End Get
    End Property

    ''' <summary>
    ''' Each call allocates a fresh Point3dClass COM object and fills it through Create. Two calls
    ''' with equal coordinates therefore return two distinct objects, and changing one does not
    ''' change the other.
    ''' </summary>
    Public Shared Function ConstructPoint3d(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As d.Point3d
        Dim ThisPoint3D As d.Point3d
        ThisPoint3D = New d.Point3dClass
        ThisPoint3D.Create(X, Y, Z)
        Return ThisPoint3D
    End Function

    ''' <summary>
    ''' Creates a new point and initialises it from SourcePoint through setFrom. The returned object
    ''' is a different instance from SourcePoint, and this method keeps no reference to the source.
    ''' </summary>
    Public Shared Function ConstructPoint3d(ByVal SourcePoint As d.Point3d) As d.Point3d
        Dim ThisPoint3D As d.Point3d
        ThisPoint3D = New d.Point3dClass
        ThisPoint3D.setFrom(SourcePoint)
        Return ThisPoint3D
    End Function


    ''' <summary>
    ''' Each read builds a new (1, 0, 0) vector through ConstructVector3d. A caller that scales or
    ''' changes the returned vector does not affect what the next read of XAxis returns.
    ''' </summary>
    Public Shared ReadOnly Property XAxis() As d.Vector3d
        Get
            Return ConstructVector3d(1, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' Like XAxis, each read returns a new (0, 1, 0) vector, so no two callers share one instance.
    ''' </summary>
    Public Shared ReadOnly Property YAxis() As d.Vector3d
        Get
            Return ConstructVector3d(0, 1, 0)
        End Get
    End Property

    ''' <summary>
    ''' Each read returns a new (0, 0, 1) vector, for the same reason as XAxis and YAxis.
    ''' </summary>
    Public Shared ReadOnly Property ZAxis() As d.Vector3d
        Get
            Return ConstructVector3d(0, 0, 1)
        End Get
    End Property

    ''' <summary>
    ''' Allocates a new Vector3dClass and sets its components with Create. XAxis, YAxis and ZAxis
    ''' are built from this method.
    ''' </summary>
    Public Shared Function ConstructVector3d(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As d.Vector3d
        Dim ThisVector3D As d.Vector3d
        ThisVector3D = New d.Vector3dClass
        ThisVector3D.Create(X, Y, Z)
        Return ThisVector3D
    End Function

    ''' <summary>
    ''' Builds a separate vector initialised from SourceVector through setFrom. Callers can change
    ''' the result without holding the source instance.
    ''' </summary>
    Public Shared Function ConstructVector3d(ByVal SourceVector As d.Vector3d) As d.Vector3d
        Dim ThisVector3D As d.Vector3d
        ThisVector3D = New d.Vector3dClass
        ThisVector3D.setFrom(SourceVector)
        Return ThisVector3D
    End Function


    ''' <summary>
    ''' Returns a new segment running from StartPoint to EndPoint. The two points are passed to the
    ''' library as given, and this method checks neither of them.
    ''' </summary>
    Public Shared Function ConstructLineSeg3d(ByVal StartPoint As d.Point3d, ByVal EndPoint As d.Point3d) As d.LineSeg3d
        Dim LineObject As d.LineSeg3d
        LineObject = New d.LineSeg3dClass
        ' The cast to Object makes this call late-bound. The name CreateFromPoints_2 is resolved
        ' against the COM object at run time rather than checked against the LineSeg3d interface
        ' at compile time. The line compiles only while Option Strict is Off. A misspelt member
        ' name would fail only when the line runs.
        CType(LineObject, Object).CreateFromPoints_2(StartPoint, EndPoint)
        Return LineObject
    End Function

    ''' <summary>
    ''' Unlike ConstructLineSeg3d, this calls CreateFromPoints directly on the typed Line3d
    ''' interface, so the compiler checks the call.
    ''' </summary>
    Public Shared Function ConstructLine3d(ByVal StartPoint As d.Point3d, ByVal EndPoint As d.Point3d) As d.Line3d
        Dim LineObject As d.Line3d
        LineObject = New d.Line3dClass
        LineObject.CreateFromPoints(StartPoint, EndPoint)
        Return LineObject
    End Function

    ''' <summary>
    ''' Creates a role named RoleName on the joint stored by Initialise and sets its class type.
    ''' When AllEditable is True, the fixed attribute list below is written. When it is False, no
    ''' attribute code is written. In both cases the new role is returned. Left out, the class type
    ''' is 0 and AllEditable is False.
    ''' </summary>
    Public Shared Function ConstructRole(ByVal RoleName As String, Optional ByVal ClassType As AstSTEELAUTOMATIONLib.eClassType = 0, Optional ByVal AllEditable As Boolean = False) As a.Role

        Dim NewRole As a.Role
        ' m_Joint must already be set by Initialise. If it is still Nothing, this line throws a
        ' NullReferenceException before ClassType or any attribute is written.
        NewRole = m_Joint.CreateRole(RoleName)
        NewRole.ClassType = ClassType
        ' The list inside this branch is the same for every RoleName and ClassType. When the flag
        ' is False, the role keeps whatever attribute state CreateRole gave it. The overloads
        ' below rely on this and write only the codes they are given.
        If AllEditable Then
            ' Writes happen in order, so a code that appears more than once in this block ends
            ' with its last write. To change a code's flag, every write of that code must be
            ' changed. Each line is a separate set call on the Role's Attribute indexed property.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_FlangeCrit) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_IntWidth) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_IntTHK) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ChordTDepth) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ChordTWidth) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_IntThkCrit) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ChordTthkCrit) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ChordBthkCrit) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ChordBDepth) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ChordBWidth) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Name) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Type) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrashAxisRatio) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrashNotionalSize) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrashRatio) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrashStub) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrashTypes) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_BotModel) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_EccentVector) = ATTRIBUTE_ALLOW_EDIT

            ' Each code is a member of eAttributeCodes resolved at compile time. A code missing
            ' from the referenced library therefore stops this file from building, not just this
            ' branch from running.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_AxisRatioCH) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CsipattType) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrackingControl) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrBHWallSlope) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrBulk_Head) = ATTRIBUTE_ALLOW_EDIT

            ' eAtt_CrCtrlRef is one of the codes this block marks read-only even though
            ' AllEditable is True. The overloads with attribute codes write only read-only when
            ' AllEditable is True, so they cannot make such a code editable. That needs a separate
            ' Attribute write on the returned role.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrCtrlRef) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrDefinedIn) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrDef_ReInfLev) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrDispPrimMod) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrDispSecMod) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrDStub) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrDesignType) = ATTRIBUTE_ALLOW_EDIT

            NewRole.Attribute(a.eAttributeCodes.eAtt_CrEOPosition) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrExtSoil) = ATTRIBUTE_ALLOW_EDIT

            NewRole.Attribute(a.eAttributeCodes.eAtt_CrForATo) = ATTRIBUTE_ALLOW_EDIT
            ' Neighbouring codes do not share one flag. Here one editable code is followed by
            ' three read-only ones, so each line must be checked by itself when editing the list.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrFrameBraceAct) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrFR_ShearModulusScaling) = ATTRIBUTE_READ_ONLY

            NewRole.Attribute(a.eAttributeCodes.eAtt_CrFR_OutOfPlaneLoad) = ATTRIBUTE_READ_ONLY

            NewRole.Attribute(a.eAttributeCodes.eAtt_CrFR_LenFactor) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrGroupingAction) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrH_T_Crit) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Crit_Weld_Leg) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_AxisRatio) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_BotThickness) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_CountItems) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_FlangeModel) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_IntThickness) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_TopThickness) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrNotionalNodeDistance) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrP0zzz) = ATTRIBUTE_ALLOW_EDIT
            ' eAtt_CrP1xzz is read-only while eAtt_CrP1xzzz on the next line is editable. The two
            ' codes are distinct enum members with separate flags.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrP1xzz) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrP1xzzz) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrPE1) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrPE2) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrCreateColumnHead) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrEndPlateCritic) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrBOLTROW17) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrThroatCategory) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrThroatSize) = ATTRIBUTE_ALLOW_EDIT

            ' The top and bottom codes are read-only, but the web code below them is editable. The
            ' flag is set code by code, not by group.
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_Top_Corrusion) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_Bottom_Corrusion) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_Web_Corrusion) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_FinPartDataFile) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_Documentation) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_OuterTubeRad) = ATTRIBUTE_ALLOW_EDIT

            ' Only flags are written in this block, never attribute values. Whatever values the
            ' role holds are left to CreateRole and to later callers.
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_uls_StressRat) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_Lubrication) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_Diameter) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_LoadAngle) = ATTRIBUTE_ALLOW_EDIT

            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_P_theta_Design) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_FlatsAcrActive) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_Sm) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_web_angle) = ATTRIBUTE_READ_ONLY

            NewRole.Attribute(a.eAttributeCodes.eAtt_Crc_AtcVertLoad) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Crc_ECT) = ATTRIBUTE_ALLOW_EDIT

            ' eAtt_CrLine is written read-only here and again further down with the same value.
            ' Making it editable would require changing both writes, because the later one wins.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrLine) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_BeamPcSize) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_FilPadTickness) = ATTRIBUTE_ALLOW_EDIT

            NewRole.Attribute(a.eAttributeCodes.eAtt_CrP_Theta) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrP1xyzz) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrUtilStr) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrRataioCHS) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrLoc_conc_Vbd) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrMinRequired) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_BeamPcWallLoc) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_FrameCod) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_FrBraceDepth) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_FrBraceWisth) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_SectionDepth) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_SectionWetness) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_SectionThk) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_SectionTWetness) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_IntDepth) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_EccentEccentric) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_EccentVector) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Eccentricity) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_DistributeFrames) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Crm_Developable) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrNodePathAngle) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrNodeChanged) = ATTRIBUTE_READ_ONLY

            ' Any new code added to this block is written only when AllEditable is True. It is
            ' still subject to the exception overloads, which run after the whole list.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrProgression) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrPunchShearF) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrPunchShearThk) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrRHwid) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrRefTotU) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_BulbouDia) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_BulbousMat) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Crr_BulbousLen) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrReported) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_PSDP) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_PdT) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrRefTotM) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrRefUniM) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrRefUniU) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_Crrefunr) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrRefunrm) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrRef_norm) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrSL) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrSec_SectionLoc) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrSSize) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_Location) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrSide_Thick) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_Pd) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_L_Fab) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_L_Band) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrTubeTub) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrTubeWid) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrTotFy) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrDoc) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ChordFailure) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ChordCriticalCorr) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ChordRatio) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ChordThickness) = ATTRIBUTE_READ_ONLY
            ' ChordTWidth, ChordBWidth and ChordTDepth were already written editable near the top
            ' of this block, and ChordCriticalCorr is written read-only twice here. Since the
            ' values match, the result is the same as one write. Changing any of them still means
            ' editing every occurrence.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ChordTWidth) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ChordBWidth) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ChordCriticalCorr) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ChordTDepth) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrTFW) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrTns) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrTorsionModulusScaling) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrTypes) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrUsageFactor) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrUtiSh) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrUtiLog) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrVelocity) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_WalThick) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrWLD) = ATTRIBUTE_ALLOW_EDIT

            ' The order of writes matters only for codes that repeat. Codes that appear once can
            ' be moved within the block without changing the result.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrAssHeight) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrAtcParAmp) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrAtcParDurat) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrATCPerAng) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrAtc_OutVertLoad) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrAlpha_FS) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_AcidValue) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrAutValue) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrBnhc) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrBou_Cut) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrBseLoc) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_Dd) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_De) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrD_H) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrD_Cover) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrD_B) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrD_Ws) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_Definition) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrDes_Lev_Reinforc) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_Dpp) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrDst_Cra) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_Dv) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrDoc2) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrE) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_Ecc) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_EX) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_EY) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_EZ) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrFullPen) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrForce) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_FriCoecf) = ATTRIBUTE_ALLOW_EDIT

            ' The G codes get the same editable flag one after another. The list skips eAtt_CrG3,
            ' and no write for it appears anywhere in this block.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrG1) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrG2) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrG4) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrG5) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrG6) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrG7) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrG8) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrG) = ATTRIBUTE_ALLOW_EDIT

            NewRole.Attribute(a.eAttributeCodes.eAtt_CrG_DOC) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrGW) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Cr_GrossFy) = ATTRIBUTE_ALLOW_EDIT

            NewRole.Attribute(a.eAttributeCodes.eAtt_CrLength) = ATTRIBUTE_READ_ONLY
            ' This is the second read-only write of eAtt_CrLine. It sets the code's final flag
            ' when AllEditable is True, unless an overload later writes it again.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrLine) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrLn_E) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_IntDistance) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_IntFailure) = ATTRIBUTE_READ_ONLY

            ' K1 and K5 to K8 are read-only, and K2 to K4 are editable. A loop over these names
            ' would need that split kept by hand.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_K1) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_K2) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_K3) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_K4) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_K5) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_K6) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_K7) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_K8) = ATTRIBUTE_READ_ONLY

            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_T) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_U) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_V) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_W1) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_W2) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_A1) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_A2) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_A4) = ATTRIBUTE_ALLOW_EDIT

            ' Fy1 and Fy2 are read-only in the same way as K1. The overloads cannot make them
            ' editable while AllEditable is True.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_Fy1) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Prop_Fy2) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_CrossCoord) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_CraneFamily) = ATTRIBUTE_ALLOW_EDIT

            ' These codes are written through the same Attribute call as every other line. Adding
            ' a code here costs one more set call on every role created with AllEditable True.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CraneSystem) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CraneSupportForce) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrCurr1) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrCurr2) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrMax_Ax) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrMa_FlSizTp) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrMa_Fl2En) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrMa_Fl1En) = ATTRIBUTE_READ_ONLY
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_DistributedFr) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_AxisRatio1) = ATTRIBUTE_ALLOW_EDIT

            ' The Emb and EcTowerTra codes all get the editable flag. None of them is written
            ' anywhere else in this block.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_EmbSize) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_EmbBotM) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_EmbTopM) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_EcTowerTra) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_CPFState) = ATTRIBUTE_ALLOW_EDIT

            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_AxialFR) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrMaxThk) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrMaxCode) = ATTRIBUTE_ALLOW_EDIT

            ' The BrShoe codes are a run of editable flags with no read-only entry among them.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ReverseThread) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_BrShoeBackangle) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_BrShoeThick) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_BrShoeIntUnibody) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_BrShoeHeight) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_BrShoeBottom) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_BrShoeWidth) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_BrShoeDepth) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_BrShoeThread) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_BrShoe) = ATTRIBUTE_ALLOW_EDIT

            ' The ArchSpan codes are editable. The blank lines between them do not change the
            ' order in which they are written.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ArchSpanNumber) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_Articulation) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ArchSpandepth) = ATTRIBUTE_ALLOW_EDIT

            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ArchSpanType) = ATTRIBUTE_ALLOW_EDIT

            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ArchSpanThick) = ATTRIBUTE_ALLOW_EDIT

            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ArchSpanWidth) = ATTRIBUTE_ALLOW_EDIT

            NewRole.Attribute(a.eAttributeCodes.eAtt_CrM_ArchSpan) = ATTRIBUTE_ALLOW_EDIT
            NewRole.Attribute(a.eAttributeCodes.eAtt_Crm_Broke) = ATTRIBUTE_ALLOW_EDIT
            ' This is the last write of the fixed list. Every attribute written by an overload
            ' with attribute codes comes after this line and overrides it.
            NewRole.Attribute(a.eAttributeCodes.eAtt_CrMC_FPSize) = ATTRIBUTE_ALLOW_EDIT

        End If
        ' The role is returned with ClassType set and, when AllEditable was True, the whole fixed
        ' list written. Callers may still change any attribute on it.
        Return NewRole
    End Function

    ''' <summary>
    ''' Adds one exception to the base ConstructRole: after that call, Attribute1 is set to the
    ''' opposite of AllEditable. Example: with AllEditable True and Attribute1 eAtt_CrM_Name, the
    ''' base writes 1 for that code and this overload then writes 0. The code ends read-only while
    ''' the rest of the list keeps its flags. With AllEditable False, the base writes nothing, so
    ''' Attribute1 becomes 1 and is the only code this call writes.
    ''' </summary>
    Public Shared Function ConstructRole(ByVal RoleName As String, ByVal ClassType As AstSTEELAUTOMATIONLib.eClassType, ByVal AllEditable As Boolean, ByVal Attribute1 As AstSTEELAUTOMATIONLib.eAttributeCodes) As a.Role
        Dim NewRole As a.Role
        Dim InitialRO As Integer
        ' The base call must run first. The writes below overwrite whatever the fixed list put on
        ' the same codes, and reversing the order would let the list undo them.
        NewRole = ConstructRole(RoleName, ClassType, AllEditable)
        ' IIf returns Object and evaluates both branch values, which has no side effect here
        ' because both are constants. CType converts the result back to Integer: True gives 0
        ' (read-only) and False gives 1 (editable).
        InitialRO = CType(IIf(AllEditable, ATTRIBUTE_READ_ONLY, ATTRIBUTE_ALLOW_EDIT), Integer)
        NewRole.Attribute(Attribute1) = InitialRO
        Return NewRole
    End Function

    ''' <summary>
    ''' Same pattern for two codes. Passing the same code twice writes the same value twice. A code
    ''' outside the fixed list is still written, so with AllEditable True it ends read-only even
    ''' though the base never touched it.
    ''' </summary>
    Public Shared Function ConstructRole(ByVal RoleName As String, ByVal ClassType As AstSTEELAUTOMATIONLib.eClassType, ByVal AllEditable As Boolean, ByVal Attribute1 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute2 As AstSTEELAUTOMATIONLib.eAttributeCodes) As a.Role
        Dim NewRole As a.Role
        Dim InitialRO As Integer
        NewRole = ConstructRole(RoleName, ClassType, AllEditable)
        InitialRO = CType(IIf(AllEditable, ATTRIBUTE_READ_ONLY, ATTRIBUTE_ALLOW_EDIT), Integer)
        NewRole.Attribute(Attribute1) = InitialRO
        NewRole.Attribute(Attribute2) = InitialRO
        Return NewRole
    End Function

    ''' <summary>
    ''' Three codes, each written with the same InitialRO after the base call. The order of the
    ''' arguments does not change the result.
    ''' </summary>
    Public Shared Function ConstructRole(ByVal RoleName As String, ByVal ClassType As AstSTEELAUTOMATIONLib.eClassType, ByVal AllEditable As Boolean, ByVal Attribute1 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute2 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute3 As AstSTEELAUTOMATIONLib.eAttributeCodes) As a.Role
        Dim NewRole As a.Role
        Dim InitialRO As Integer
        NewRole = ConstructRole(RoleName, ClassType, AllEditable)
        InitialRO = CType(IIf(AllEditable, ATTRIBUTE_READ_ONLY, ATTRIBUTE_ALLOW_EDIT), Integer)
        NewRole.Attribute(Attribute1) = InitialRO
        NewRole.Attribute(Attribute2) = InitialRO
        NewRole.Attribute(Attribute3) = InitialRO
        Return NewRole
    End Function

    ''' <summary>
    ''' Four codes. Example: AllEditable False with four codes gives exactly four writes of 1 and
    ''' leaves every other attribute as CreateRole left it.
    ''' </summary>
    Public Shared Function ConstructRole(ByVal RoleName As String, ByVal ClassType As AstSTEELAUTOMATIONLib.eClassType, ByVal AllEditable As Boolean, ByVal Attribute1 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute2 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute3 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute4 As AstSTEELAUTOMATIONLib.eAttributeCodes) As a.Role
        Dim NewRole As a.Role
        Dim InitialRO As Integer
        NewRole = ConstructRole(RoleName, ClassType, AllEditable)
        InitialRO = CType(IIf(AllEditable, ATTRIBUTE_READ_ONLY, ATTRIBUTE_ALLOW_EDIT), Integer)
        NewRole.Attribute(Attribute1) = InitialRO
        NewRole.Attribute(Attribute2) = InitialRO
        NewRole.Attribute(Attribute3) = InitialRO
        NewRole.Attribute(Attribute4) = InitialRO
        Return NewRole
    End Function

    ''' <summary>
    ''' Five codes. With AllEditable True, a code that the fixed list already marks read-only, such
    ''' as eAtt_CrLine, gets the same 0 again and is unchanged.
    ''' </summary>
    Public Shared Function ConstructRole(ByVal RoleName As String, ByVal ClassType As AstSTEELAUTOMATIONLib.eClassType, ByVal AllEditable As Boolean, ByVal Attribute1 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute2 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute3 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute4 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute5 As AstSTEELAUTOMATIONLib.eAttributeCodes) As a.Role
        Dim NewRole As a.Role
        Dim InitialRO As Integer
        NewRole = ConstructRole(RoleName, ClassType, AllEditable)
        InitialRO = CType(IIf(AllEditable, ATTRIBUTE_READ_ONLY, ATTRIBUTE_ALLOW_EDIT), Integer)
        NewRole.Attribute(Attribute1) = InitialRO
        NewRole.Attribute(Attribute2) = InitialRO
        NewRole.Attribute(Attribute3) = InitialRO
        NewRole.Attribute(Attribute4) = InitialRO
        NewRole.Attribute(Attribute5) = InitialRO
        Return NewRole
    End Function

    ''' <summary>
    ''' Six codes. The parameter list continues across the line break, and each code is written
    ''' once, in argument order.
    ''' </summary>
    Public Shared Function ConstructRole(ByVal RoleName As String, ByVal ClassType As AstSTEELAUTOMATIONLib.eClassType, ByVal AllEditable As Boolean, ByVal Attribute1 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute2 As AstSTEELAUTOMATIONLib.eAttributeCodes, _
                                         ByVal Attribute3 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute4 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute5 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute6 As AstSTEELAUTOMATIONLib.eAttributeCodes) As a.Role
        Dim NewRole As a.Role
        Dim InitialRO As Integer
        NewRole = ConstructRole(RoleName, ClassType, AllEditable)
        InitialRO = CType(IIf(AllEditable, ATTRIBUTE_READ_ONLY, ATTRIBUTE_ALLOW_EDIT), Integer)
        NewRole.Attribute(Attribute1) = InitialRO
        NewRole.Attribute(Attribute2) = InitialRO
        NewRole.Attribute(Attribute3) = InitialRO
        NewRole.Attribute(Attribute4) = InitialRO
        NewRole.Attribute(Attribute5) = InitialRO
        NewRole.Attribute(Attribute6) = InitialRO
        Return NewRole
    End Function

    ''' <summary>
    ''' Seven codes, following the same base-call-then-exceptions order as the smaller overloads.
    ''' </summary>
    Public Shared Function ConstructRole(ByVal RoleName As String, ByVal ClassType As AstSTEELAUTOMATIONLib.eClassType, ByVal AllEditable As Boolean, ByVal Attribute1 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute2 As AstSTEELAUTOMATIONLib.eAttributeCodes, _
                                         ByVal Attribute3 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute4 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute5 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute6 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute7 As AstSTEELAUTOMATIONLib.eAttributeCodes) As a.Role
        Dim NewRole As a.Role
        Dim InitialRO As Integer
        NewRole = ConstructRole(RoleName, ClassType, AllEditable)
        InitialRO = CType(IIf(AllEditable, ATTRIBUTE_READ_ONLY, ATTRIBUTE_ALLOW_EDIT), Integer)
        NewRole.Attribute(Attribute1) = InitialRO
        NewRole.Attribute(Attribute2) = InitialRO
        NewRole.Attribute(Attribute3) = InitialRO
        NewRole.Attribute(Attribute4) = InitialRO
        NewRole.Attribute(Attribute5) = InitialRO
        NewRole.Attribute(Attribute6) = InitialRO
        NewRole.Attribute(Attribute7) = InitialRO
        Return NewRole
    End Function

    ''' <summary>
    ''' Eight codes. Each code receives the single InitialRO value, so this overload cannot mix
    ''' read-only and editable exceptions in one call.
    ''' </summary>
    Public Shared Function ConstructRole(ByVal RoleName As String, ByVal ClassType As AstSTEELAUTOMATIONLib.eClassType, ByVal AllEditable As Boolean, ByVal Attribute1 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute2 As AstSTEELAUTOMATIONLib.eAttributeCodes, _
                                    ByVal Attribute3 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute4 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute5 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute6 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute7 As AstSTEELAUTOMATIONLib.eAttributeCodes, _
                                    ByVal Attribute8 As AstSTEELAUTOMATIONLib.eAttributeCodes) As a.Role
        Dim NewRole As a.Role
        Dim InitialRO As Integer
        NewRole = ConstructRole(RoleName, ClassType, AllEditable)
        InitialRO = CType(IIf(AllEditable, ATTRIBUTE_READ_ONLY, ATTRIBUTE_ALLOW_EDIT), Integer)
        NewRole.Attribute(Attribute1) = InitialRO
        NewRole.Attribute(Attribute2) = InitialRO
        NewRole.Attribute(Attribute3) = InitialRO
        NewRole.Attribute(Attribute4) = InitialRO
        NewRole.Attribute(Attribute5) = InitialRO
        NewRole.Attribute(Attribute6) = InitialRO
        NewRole.Attribute(Attribute7) = InitialRO
        NewRole.Attribute(Attribute8) = InitialRO
        Return NewRole
    End Function

    ''' <summary>
    ''' Nine codes. Like every overload here, it makes exactly one base call, so the fixed list is
    ''' written at most once per role.
    ''' </summary>
    Public Shared Function ConstructRole(ByVal RoleName As String, ByVal ClassType As AstSTEELAUTOMATIONLib.eClassType, ByVal AllEditable As Boolean, ByVal Attribute1 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute2 As AstSTEELAUTOMATIONLib.eAttributeCodes, _
                                    ByVal Attribute3 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute4 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute5 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute6 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute7 As AstSTEELAUTOMATIONLib.eAttributeCodes, _
                                   ByVal Attribute8 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute9 As AstSTEELAUTOMATIONLib.eAttributeCodes) As a.Role
        Dim NewRole As a.Role
        Dim InitialRO As Integer
        NewRole = ConstructRole(RoleName, ClassType, AllEditable)
        InitialRO = CType(IIf(AllEditable, ATTRIBUTE_READ_ONLY, ATTRIBUTE_ALLOW_EDIT), Integer)
        NewRole.Attribute(Attribute1) = InitialRO
        NewRole.Attribute(Attribute2) = InitialRO
        NewRole.Attribute(Attribute3) = InitialRO
        NewRole.Attribute(Attribute4) = InitialRO
        NewRole.Attribute(Attribute5) = InitialRO
        NewRole.Attribute(Attribute6) = InitialRO
        NewRole.Attribute(Attribute7) = InitialRO
        NewRole.Attribute(Attribute8) = InitialRO
        NewRole.Attribute(Attribute9) = InitialRO
        Return NewRole
    End Function

    ''' <summary>
    ''' Ten codes is the largest overload. A role needing more exceptions must get extra Attribute
    ''' writes on the returned role, and those writes must come after this call so the fixed list
    ''' does not overwrite them.
    ''' </summary>
    Public Shared Function ConstructRole(ByVal RoleName As String, ByVal ClassType As AstSTEELAUTOMATIONLib.eClassType, ByVal AllEditable As Boolean, ByVal Attribute1 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute2 As AstSTEELAUTOMATIONLib.eAttributeCodes, _
                                   ByVal Attribute3 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute4 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute5 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute6 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute7 As AstSTEELAUTOMATIONLib.eAttributeCodes, _
                                   ByVal Attribute8 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute9 As AstSTEELAUTOMATIONLib.eAttributeCodes, ByVal Attribute10 As AstSTEELAUTOMATIONLib.eAttributeCodes) As a.Role
        Dim NewRole As a.Role
        Dim InitialRO As Integer
        NewRole = ConstructRole(RoleName, ClassType, AllEditable)
        InitialRO = CType(IIf(AllEditable, ATTRIBUTE_READ_ONLY, ATTRIBUTE_ALLOW_EDIT), Integer)
        NewRole.Attribute(Attribute1) = InitialRO
        NewRole.Attribute(Attribute2) = InitialRO
        NewRole.Attribute(Attribute3) = InitialRO
        NewRole.Attribute(Attribute4) = InitialRO
        NewRole.Attribute(Attribute5) = InitialRO
        NewRole.Attribute(Attribute6) = InitialRO
        NewRole.Attribute(Attribute7) = InitialRO
        NewRole.Attribute(Attribute8) = InitialRO
        NewRole.Attribute(Attribute9) = InitialRO
        NewRole.Attribute(Attribute10) = InitialRO
        Return NewRole
    End Function

End Class
