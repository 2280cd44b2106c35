' Builds an eaves tie connection in the joint: a bracket on the eaves beam, a tie member running
' to a fixing cleat on the eaves purlin, the bolts joining them and end shortenings on the tie.
' All state is Shared. Initialise stores the rule, joint and eaves beam and fills the dimension
' fields from two ODBC tables, the caller sets roles, section names, gauge lines, position and
' pitch through the write-only properties, and CreateEavesTie then reads all of it. Rule-backed
' properties read the current rule's value by key on each access, so they work only after
' Initialise. Each part, bolt and shortening made here is appended to the caller's CreatedObjects,
' and the purlin cleat is left in FBCleat with IsFBCleat set.
Option Explicit On
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Friend Class ColdRolledEavesTieTypeA


    ''' <summary>
    ''' Compared with the rule's EavesTieType value in CreateEavesTie; the two restraint bracket
    ''' values share one branch, and the Only value stops after the bracket and its bolts, so no tie
    ''' or purlin cleat is made.
    ''' </summary>
    Private Const EAVES_TIE_FIXING_BRACKET As String = "EavesTieFB"
    Private Const EAVES_TIE_RESTRAINT_BRACKET As String = "EavesTieRB"
    Private Const EAVES_TIE_RESTRAINT_BRACKET_ONLY As String = "EavesTieRBOnly"

    ''' <summary>
    ''' Shared fields hold the last rule, joint and eaves beam passed to Initialise, so every later
    ''' call works on them until Initialise runs again.
    ''' </summary>
    Private Shared m_Joint As Joint
    Private Shared m_Rule As RoofAntiSagType1
    Private Shared m_EavesBeam As StraightBeam
    Private Shared m_EavesBeamThickness As Single
    Private Shared m_EavesBeamGaugeLine1 As Single
    Private Shared m_EavesBeamGaugeLine2 As Single
    Private Shared m_EavesBeamGaugeLineFlange As Single
    ''' <summary>
    ''' Used as a signed multiplier on X offsets and on the quarter turns about Y, so its sign picks
    ''' the side of the setting-out point; a value of -1 mirrors every offset made with 1.
    ''' </summary>
    Private Shared m_EavesTiePosistion As Short
    Private Shared m_EavesTieTypeNameText As String
    Private Shared m_EavesTieSectionName As String
    Private Shared m_FixingBracketTypeNameText As String
    Private Shared m_FixingBracketSectionName As String
    Private Shared m_EavesBracketSectionName As String
    Private Shared m_EavesBracketSPCommodity As String
    ''' <summary>
    ''' Rows of holes across the web in the second eaves-beam bolt group, read from column 3 of the
    ''' eaves ties row.
    ''' </summary>
    Private Shared m_NumberOfHoles_EB_Y As Integer
    Private Shared m_RestraintBracketWeight As Single
    Private Shared m_MemberThickness As Single
    Private Shared m_MemberGuageLine1 As Single
    Private Shared m_MemberGuageLine2 As Single
    Private Shared m_EBBoltsDiameter As Single
    Private Shared m_ETBoltsDiameter As Single
    Private Shared m_PurlinBoltsDiameter As Single
    ''' <summary>
    ''' Bolt pitch along the beam; in the restraint branch a zero value is swapped for 100 only
    ''' while each bolt group is created and then set back, so the tie end calculation still sees
    ''' zero.
    ''' </summary>
    Private Shared m_StrutHolesPitchAlong As Single
    Private Shared m_StrutPointRefFactor As Single

    Private Shared m_Role_EavesTie As Role
    Private Shared m_Role_EB_Bracket As Role
    Private Shared m_Role_TIE_Bracket As Role
    Private Shared m_Role_Bolts_EB As Role
    Private Shared m_Role_Bolts_TIE As Role

    'setbacks
    Private Shared m_EB_WEB_BEND_DISTANCE As Single
    ''' <summary>
    ''' These setbacks, with the web bend distance above, come from columns 4 to 12 of the eaves
    ''' ties row and are offsets in the bracket start system built in CreateEavesTie.
    ''' </summary>
    Private Shared m_EB_CLEAT_VERTICAL_GAP As Single
    Private Shared m_EB_CLEAT_SETOUT_DISTANCE As Single
    Private Shared m_EB_CLEAT_THICKNESS As Single
    Private Shared m_EB_TIE_POSITION_X As Single
    Private Shared m_EB_TIE_POSITION_Y As Single
    Private Shared m_EB_TIE_POSITION_Z As Single
    Private Shared m_EB_FIXING_CLEAT_HOLE_DISTANCE As Single
    Private Shared m_EAVES_TIE_END_DISTANCE As Single
    ''' <summary>
    ''' Added to SettingOut to move the purlin-side reference system along the beam X axis.
    ''' </summary>
    Private Shared m_StrutOffsetAlongX As Double
    ''' <summary>
    ''' Set to the purlin fixing cleat by each call that reaches the tie stage; CreateEavesTie sets
    ''' IsFBCleat to True and never back to False.
    ''' </summary>
    Private Shared m_FBCleat As StraightBeam
    Private Shared m_IsFBCleat As Boolean
    Friend Shared Property IsFBCleat() As Boolean
        Get
            Return m_IsFBCleat
        End Get
        Set(ByVal Value As Boolean)
            m_IsFBCleat = Value
        End Set
    End Property
    Friend Shared Property FBCleat() As StraightBeam
        Get
            Return m_FBCleat
        End Get
        Set(ByVal Value As StraightBeam)
            m_FBCleat = Value
        End Set
    End Property
    Private Shared ReadOnly Property EavesBeam() As StraightBeam
        Get
            Return m_EavesBeam
        End Get
    End Property
    Friend Shared WriteOnly Property EavesTiePosistion() As Short
        Set(ByVal Value As Short)
            m_EavesTiePosistion = Value
        End Set
    End Property
    ''' <summary>
    ''' Read from the rule on each access and used to choose the bracket branch and the early exit.
    ''' </summary>
    Private Shared ReadOnly Property EavesBracketType() As String
        Get
            Return CStr(m_Rule("EavesTieType").Value)
        End Get
    End Property
    Friend Shared WriteOnly Property EavesTieTypeNameText() As String
        Set(ByVal Value As String)
            m_EavesTieTypeNameText = Value
        End Set
    End Property
    Friend Shared WriteOnly Property EavesTieSectionName() As String
        Set(ByVal Value As String)
            m_EavesTieSectionName = Value
        End Set
    End Property
    Friend Shared WriteOnly Property EavesTieFBTypeNameText() As String
        Set(ByVal Value As String)
            m_FixingBracketTypeNameText = Value
        End Set
    End Property
    Friend Shared WriteOnly Property EavesTieFBSectionName() As String
        Set(ByVal Value As String)
            m_FixingBracketSectionName = Value
        End Set
    End Property
    Friend Shared WriteOnly Property MemberThickness() As Double
        Set(ByVal Value As Double)
            m_MemberThickness = Value
        End Set
    End Property
    Friend Shared WriteOnly Property MemberGuageLine1() As Double
        Set(ByVal Value As Double)
            m_MemberGuageLine1 = Value
        End Set
    End Property
    Friend Shared WriteOnly Property MemberGuageLine2() As Double
        Set(ByVal Value As Double)
            m_MemberGuageLine2 = Value
        End Set
    End Property
    Friend Shared WriteOnly Property StrutHolesPitchAlong() As Double
        Set(ByVal Value As Double)
            m_StrutHolesPitchAlong = Value
        End Set
    End Property
    Friend Shared Property StrutPointRefFactor() As Double
        Get
            Return m_StrutPointRefFactor
        End Get
        Set(ByVal Value As Double)
            m_StrutPointRefFactor = Value
        End Set
    End Property
    Private Shared ReadOnly Property EavesBraceMaterial() As String
        Get
            Return CStr(m_Rule("EavesTieMaterial").Value)
        End Get
    End Property

    Private Shared ReadOnly Property EavesBraceCoating() As String
        Get
            Return CStr(m_Rule("EavesTieCoating").Value)
        End Get
    End Property

    Private Shared ReadOnly Property EavesBraceName() As String
        Get
            Return CStr(m_Rule("EavesTieName").Value)
        End Get
    End Property
    Private Shared ReadOnly Property EavesBraceCommodity() As String
        Get
            Return CStr(m_Rule("EavesTieCommodity").Value)
        End Get
    End Property
    Private Shared ReadOnly Property EavesBracePrefix() As String
        Get
            Return CStr(m_Rule("EavesTiePrefix").Value)
        End Get
    End Property
    Friend Shared WriteOnly Property Role_EavesBrace() As Role
        Set(ByVal Value As Role)
            m_Role_EavesTie = Value
        End Set
    End Property
    Friend Shared WriteOnly Property Role_EB_Bracket() As Role
        Set(ByVal Value As Role)
            m_Role_EB_Bracket = Value
        End Set
    End Property
    Friend Shared WriteOnly Property Role_TIE_Bracket() As Role
        Set(ByVal Value As Role)
            m_Role_TIE_Bracket = Value
        End Set
    End Property
    Friend Shared WriteOnly Property Role_EB_Bolts() As Role
        Set(ByVal Value As Role)
            m_Role_Bolts_EB = Value
        End Set
    End Property
    Friend Shared WriteOnly Property Role_TIE_Bolts() As Role
        Set(ByVal Value As Role)
            m_Role_Bolts_TIE = Value
        End Set
    End Property
    ''' <summary>
    ''' Bolt settings for the bolts that fix the restraint bracket to the eaves beam; the four below
    ''' are for the bolts at both tie ends.
    ''' </summary>
    Private Shared ReadOnly Property EavesBeamBoltsType() As String
        Get
            Return CStr(m_Rule("ETRestraintBracketFixingBoltsType").Value)
        End Get
    End Property
    Private Shared ReadOnly Property EavesBeamBoltsMaterial() As String
        Get
            Return CStr(m_Rule("ETRestraintBracketFixingBoltsGrade").Value)
        End Get
    End Property
    Private Shared ReadOnly Property EavesBeamBoltsCoating() As String
        Get
            Return CStr(m_Rule("ETRestraintBracketFixingBoltsCoating").Value)
        End Get
    End Property
    Private Shared ReadOnly Property EavesBeamBoltsAssembly() As String
        Get
            Return CStr(m_Rule("ETRestraintBracketFixingBoltsAssembly").Value)
        End Get
    End Property
    Private Shared ReadOnly Property EavesTieBoltsType() As String
        Get
            Return CStr(m_Rule("EavesTieFixingBoltsType").Value)
        End Get
    End Property
    Private Shared ReadOnly Property EavesTieBoltsMaterial() As String
        Get
            Return CStr(m_Rule("EavesTieFixingBoltsGrade").Value)
        End Get
    End Property
    Private Shared ReadOnly Property EavesTieBoltsCoating() As String
        Get
            Return CStr(m_Rule("EavesTieFixingBoltsCoating").Value)
        End Get
    End Property
    Private Shared ReadOnly Property EavesTieBoltsAssembly() As String
        Get
            Return CStr(m_Rule("EavesTieFixingBoltsAssembly").Value)
        End Get
    End Property
    Private Shared ReadOnly Property EavesBraceCleatMaterial() As String
        Get
            Return CStr(m_Rule("ETRestraintBracketMaterial").Value)
        End Get
    End Property
    Private Shared ReadOnly Property EavesBraceCleatCoating() As String
        Get
            Return CStr(m_Rule("ETRestraintBracketCoating").Value)
        End Get
    End Property
    Private Shared ReadOnly Property EavesBraceCleatName() As String
        Get
            Return CStr(m_Rule("ETRestraintBracketName").Value)
        End Get
    End Property
    Private Shared ReadOnly Property EavesBraceCleatCommodity() As String
        Get
            Return CStr(m_Rule("ETRestraintBracketName").Value)
        End Get
    End Property
    Private Shared ReadOnly Property EavesBraceCleatPrefix() As String
        Get
            Return CStr(m_Rule("ETRestraintBracketPrefix").Value)
        End Get
    End Property
    Friend Shared Property StrutOffsetAlongX() As Double
        Get
            Return m_StrutOffsetAlongX
        End Get
        Set(ByVal Value As Double)
            m_StrutOffsetAlongX = Value
        End Set
    End Property


    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Must run before CreateEavesTie; finds the eaves beam's accessory row by class type, section
    ''' name and manufacturer, then follows its key to the eaves tie bracket row.
    ''' </summary>
    Friend Shared Sub Initialise(ByRef CurrentRule As AstCADSRuleBase, ByRef EavesBeam As StraightBeam)
        m_Rule = CurrentRule
        m_Joint = CurrentRule.Joint
        m_EavesBeam = EavesBeam
        Dim EBTable As DSCODBCCOMLib.OdbcTable
        Dim ProfTable As New DSCODBCCOMLib.OdbcTableClass

        ProfTable.SetCurrent("UK_SPT_CR_Accessories")

        Dim SectionName As String = EavesBeam.getProfType.getSectionName
        Dim ClassType As String
        Dim EavesBeamProfile As IProfType = EavesBeam.getProfType
        Dim SectionFamily As String = New String(CType("", Char()))
        Dim SectionSubClass As String = New String(CType("", Char()))
        ' SectionFamily and SectionSubClass only receive outputs here; ClassType is the one used
        ' as a search key.
        EavesBeamProfile.getSectionClass(SectionFamily, SectionSubClass, ClassType)
        ProfTable.AddSearchCriteria(1, ClassType)
        ProfTable.AddSearchCriteria(2, SectionName)
        ProfTable.AddSearchCriteria(3, m_Rule.ManufacturerName)
        ' Column 12 must also equal 1 for a row to match; the first match supplies the values read
        ' below.
        ProfTable.AddSearchCriteria(12, 1)
        ProfTable.Search()

        ' Columns 5, 7, 8 and 9 give the beam thickness, the two web gauge lines and the flange
        ' gauge line; column 13 is the key into the eaves ties table.
        m_EavesBeamThickness = CSng(ProfTable.GetAt(5))
        m_EavesBeamGaugeLine1 = CSng(ProfTable.GetAt(7))
        m_EavesBeamGaugeLine2 = CSng(ProfTable.GetAt(8))
        m_EavesBeamGaugeLineFlange = CSng(ProfTable.GetAt(9))
        Dim EBTableIndex As Object = ProfTable.GetAt(13)


        EBTable = New DSCODBCCOMLib.OdbcTableClass
        EBTable.SetCurrent("UK_SPT_CR_Accessories_EavesTies")
        ' The bracket row is chosen by key, not by search; its 16 columns fill the section name,
        ' weight, hole rows, setbacks, three bolt diameters and commodity.
        EBTable.SetCurrentKey(EBTableIndex)

        m_EavesBracketSectionName = CType(EBTable.GetAt(1), String)
        m_RestraintBracketWeight = CSng(EBTable.GetAt(2))
        m_NumberOfHoles_EB_Y = CType(EBTable.GetAt(3), Integer)
        m_EB_WEB_BEND_DISTANCE = CSng(EBTable.GetAt(4))
        m_EB_CLEAT_VERTICAL_GAP = CSng(EBTable.GetAt(5))
        m_EB_CLEAT_SETOUT_DISTANCE = CSng(EBTable.GetAt(6))
        m_EB_CLEAT_THICKNESS = CSng(EBTable.GetAt(7))
        m_EB_TIE_POSITION_X = CSng(EBTable.GetAt(8))
        m_EB_TIE_POSITION_Y = CSng(EBTable.GetAt(9))
        m_EB_TIE_POSITION_Z = CSng(EBTable.GetAt(10))
        m_EB_FIXING_CLEAT_HOLE_DISTANCE = CSng(EBTable.GetAt(11))
        m_EAVES_TIE_END_DISTANCE = CSng(EBTable.GetAt(12))
        m_EBBoltsDiameter = CSng(EBTable.GetAt(13))
        m_ETBoltsDiameter = CSng(EBTable.GetAt(14))
        m_PurlinBoltsDiameter = CSng(EBTable.GetAt(15))
        m_EavesBracketSPCommodity = CStr(EBTable.GetAt(16))
    End Sub
    ''' <summary>
    ''' Places one eaves tie at SettingOut along SystemCS: a bracket on the eaves beam, then, unless
    ''' the type is restraint-bracket-only, a purlin cleat, the tie between bracket and cleat, its
    ''' two end shortenings and end bolts.
    ''' </summary>
    Friend Shared Sub CreateEavesTie(ByVal SettingOut As Double, ByVal EavesPurlin As StraightBeam, ByVal SystemCS As CS3d, ByVal IsBoltingToTopFB As Boolean, ByRef CreatedObjects As AstObjectsArr)
        Dim EavesTieInsPoint As New Point3d
        Dim TieRefLineStartCs As CS3d
        Dim TieRefline As StraightBeam
        Dim BoltedPartsArray As AstObjectsArr
        Dim EBBoltedPartsArray As AstObjectsArr
        Dim Bolt As Bolt
        Dim NumOfBolts As Integer
        Dim TieLength As Double
        Dim BeamRefCs As New CS3dClass
        Dim NewCs As CS3d
        Dim FixingCleat As StraightBeam
        Dim FCInserPoint As New Point3d
        Dim TieRefAxisPoint As Point3d
        Dim EaveBeamming As plane
        Dim pointOrigin As Point3d
        Dim CreationNormal As Vector3d

        Dim IsBarSymmetricalAtTheStart As Boolean
        Dim IsPurlinIntersected As Boolean

        ' BeamRefCs is the purlin-side system: SystemCS moved along its X axis by SettingOut plus
        ' StrutOffsetAlongX, e.g. 1200 plus 50 puts it 1250 along.
        BeamRefCs.Matrix3d = SystemCS.Matrix3d
        BeamRefCs.Origin = SystemCS.Origin
        BeamRefCs.TranslateCS(ConstructionHelpers.ConstructVector3d(SettingOut + m_StrutOffsetAlongX, 0.0, 0.0))

        TieRefLineStartCs = New DSCGEOMCOMLib.CS3d

        TieRefLineStartCs = EavesBeam.getSysCSStart

        IsBarSymmetricalAtTheStart = GeometryHelpers.SetMirrCS(EavesBeam, TieRefLineStartCs)

        ' The start system keeps the eaves beam's orientation but takes its origin from the root
        ' reference axis, so all later offsets are measured from that axis.
        TieRefLineStartCs.Origin = EavesBeam.BeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.PROF_AXIS_ROOT, New DSCGEOMCOMLib.Vector3d)
        TieRefAxisPoint = New Point3d
        TieRefAxisPoint.setFrom(BeamRefCs.Origin)
        ' The setting-out origin is brought into the start system through the inverse matrix; its
        ' local x then slides the system along the beam to the tie station.
        TieRefAxisPoint.TransformBy(TieRefLineStartCs.Matrix3d.Inverse)
        ' X also gains half the pitch on the position side, e.g. pitch 100 and position -1 give
        ' -50; Y is lifted by the web bend distance plus the beam thickness.
        TieRefLineStartCs.TranslateCS(ConstructionHelpers.ConstructVector3d(TieRefAxisPoint.x + ((m_StrutHolesPitchAlong / 2.0) * m_EavesTiePosistion), m_EB_WEB_BEND_DISTANCE + m_EavesBeamThickness, 0.0))

        BoltedPartsArray = m_Joint.CreateObjectsArray

        ' Both branches fix TieLength and NumOfBolts, which set the first shortening and the bolt
        ' group at the tie start.
        Select Case EavesBracketType
            Case EAVES_TIE_RESTRAINT_BRACKET, EAVES_TIE_RESTRAINT_BRACKET_ONLY
                TieLength = 40
                NumOfBolts = 2
                ' The tie start is built in the start system's local axes and then moved to world
                ' coordinates, before the system itself is shifted below.
                EavesTieInsPoint.setFrom(ConstructionHelpers.ConstructPoint3d(m_EB_TIE_POSITION_X * m_EavesTiePosistion, m_EB_TIE_POSITION_Y, m_EB_TIE_POSITION_Z + m_EavesBeamGaugeLine2 + m_EB_CLEAT_VERTICAL_GAP))
                EavesTieInsPoint.TransformBy(TieRefLineStartCs.Matrix3d)
                ' Moves the system to the bracket insertion point: setout along X on the position
                ' side and the vertical gap along Z.
                TieRefLineStartCs.TranslateCS(ConstructionHelpers.ConstructVector3d(m_EB_CLEAT_SETOUT_DISTANCE * m_EavesTiePosistion, 0, m_EB_CLEAT_VERTICAL_GAP))


                Dim EBCleat As ISpecialPart = m_Joint.CreateSpecialPart(m_Role_EB_Bracket, 1.0, m_EavesBracketSectionName, TieRefLineStartCs)

                EBCleat.Material = EavesBraceCleatMaterial
                EBCleat.Coating = EavesBraceCleatCoating
                EBCleat.Denotation = EavesBraceCleatName
                EBCleat.ItemNumber = m_EavesBracketSPCommodity
                EBCleat.Weight = m_RestraintBracketWeight
                EBCleat.IsMainPart = True
                EBCleat.MainPartPrefix = CStr(m_Rule("ETRestraintBracketPrefix").Value)

                CreatedObjects.Add(EBCleat)
                ' The bracket goes into BoltedPartsArray, so the tie-start bolts made later
                ' connect it to the tie.
                BoltedPartsArray.Add(EBCleat)

                ' The height of the fixing cleat in the web: that is a
                ' function of the flange of the eavesbeam - gaugeline of the tie 
                ' plus the setback above the flange 
                TieRefLineStartCs.TranslateCS(ConstructionHelpers.ConstructVector3d(0, m_EavesBeamGaugeLineFlange - (m_EB_WEB_BEND_DISTANCE + m_EavesBeamThickness), 0))

                ' ''''BOLTS INFINIT
                Dim ReverseHolesEBRB As Boolean = False
                ' With zero pitch the two-bolt group is built at 100 pitch and the field is set
                ' back to zero after creation.
                If m_StrutHolesPitchAlong = 0 Then
                    ReverseHolesEBRB = True
                    m_StrutHolesPitchAlong = 100.0
                End If

                ' First group: two bolts at the pitch in one row, placed on the flange gauge line
                ' and joining the eaves beam to the bracket.
                Bolt = m_Joint.CreateBoltInfinitMid(m_Role_Bolts_EB, EavesBeamBoltsMaterial, EavesBeamBoltsType, m_StrutHolesPitchAlong, 0, 2, 1, CType(m_EBBoltsDiameter, Double), TieRefLineStartCs)

                If ReverseHolesEBRB Then
                    m_StrutHolesPitchAlong = 0.0
                    ReverseHolesEBRB = False
                End If

                Bolt.BoltSet = EavesBeamBoltsAssembly
                Bolt.SetHoleTolerance(2, True)

                ' The same two-part array serves both eaves-beam bolt groups.
                EBBoltedPartsArray = m_Joint.CreateObjectsArray
                EBBoltedPartsArray.Add(EavesBeam)
                EBBoltedPartsArray.Add(EBCleat)
                Bolt.Connect(EBBoltedPartsArray)

                CreatedObjects.Add(Bolt)
                '' '' '' '' '' '' On a second thought, I dont like the idea of having the EBCleat be connected to the top of the flange, let's keep it connected to the web

                TieRefLineStartCs.TranslateCS(ConstructionHelpers.ConstructVector3d(0, m_EB_WEB_BEND_DISTANCE + m_EavesBeamThickness - m_EavesBeamGaugeLineFlange, m_EavesBeamGaugeLine1 + m_EavesBeamGaugeLine2 / 2.0 - m_EB_CLEAT_VERTICAL_GAP))
                TieRefLineStartCs.RotateCSAroundX(Math.PI / 2.0)

                ' ''''BOLTS INFINIT
                If m_StrutHolesPitchAlong = 0 Then
                    ReverseHolesEBRB = True
                    m_StrutHolesPitchAlong = 100.0
                End If

                Bolt = m_Joint.CreateBoltInfinitMid(m_Role_Bolts_EB, EavesBeamBoltsMaterial, EavesBeamBoltsType, m_StrutHolesPitchAlong, m_EavesBeamGaugeLine2, 2, m_NumberOfHoles_EB_Y, CType(m_EBBoltsDiameter, Double), TieRefLineStartCs)

                If ReverseHolesEBRB Then
                    m_StrutHolesPitchAlong = 0.0
                    ReverseHolesEBRB = False
                End If

                Bolt.BoltSet = EavesBeamBoltsAssembly
                Bolt.SetHoleTolerance(2, True)
                Bolt.Connect(EBBoltedPartsArray)

                CreatedObjects.Add(Bolt)

            Case EAVES_TIE_FIXING_BRACKET
                TieLength = 0
                NumOfBolts = 1

                EavesTieSectionName = m_EavesTieSectionName

                EavesTieInsPoint.setFrom(ConstructionHelpers.ConstructPoint3d((m_EB_TIE_POSITION_X * m_EavesTiePosistion), m_EB_FIXING_CLEAT_HOLE_DISTANCE, (m_EavesBeamGaugeLine1 + m_EavesBeamGaugeLine2)))

                EavesTieInsPoint.TransformBy(TieRefLineStartCs.Matrix3d)
                TieRefLineStartCs.TranslateCS(ConstructionHelpers.ConstructVector3d(m_EB_TIE_POSITION_X * m_EavesTiePosistion, 0, (m_EavesBeamGaugeLine1 + m_EavesBeamGaugeLine2)))
                ' Turns the system a quarter turn about Y towards the position side so the cleat
                ' is built square to the web.
                TieRefLineStartCs.RotateCSAroundY(Math.PI / 2.0 * m_EavesTiePosistion)

                ' Cleat on the eaves beam with zero member thickness and the eaves-beam bolt
                ' diameter; it joins BoltedPartsArray for the tie-start bolt.
                FixingCleat = CreateFixingCleat(m_Role_Bolts_TIE, TieRefLineStartCs, EavesBeam, 0, True, m_EBBoltsDiameter, CreatedObjects)
                FixingCleat.IsMainPart = True
                FixingCleat.MainPartPrefix = CStr(m_Rule("ETRestraintBracketPrefix").Value)
                CreatedObjects.Add(FixingCleat)
                BoltedPartsArray.Add(FixingCleat)

                ' Undoes the quarter turn made above.
                TieRefLineStartCs.RotateCSAroundY((Math.PI / 2.0 * m_EavesTiePosistion) * -1.0)
        End Select

        ' The restraint-bracket-only type ends here with no tie, purlin cleat or tie bolts.
        If EavesBracketType = EAVES_TIE_RESTRAINT_BRACKET_ONLY Then Exit Sub

        ' Purlin-side point in BeamRefCs local axes; the Z term simplifies to gauge1 + gauge2 *
        ' (0.5 + factor), so factor 0 gives gauge1 + gauge2/2 and factor 0.5 gives gauge1 +
        ' gauge2.
        TieRefAxisPoint.setFrom(ConstructionHelpers.ConstructPoint3d((m_StrutHolesPitchAlong / 2.0 + m_EB_TIE_POSITION_X) * m_EavesTiePosistion, -999999, m_MemberGuageLine1 + (m_MemberGuageLine2 * (0.5 - m_StrutPointRefFactor + m_StrutPointRefFactor * 2.0F))))
        TieRefAxisPoint.TransformBy(BeamRefCs.Matrix3d)

        IsPurlinIntersected = False
        IsPurlinIntersected = GeometryHelpers.IntersectionOfAxisAndBody(TieRefAxisPoint, BeamRefCs.YAxis, EavesPurlin, BeamRefCs.Origin, AstSTEELAUTOMATIONLib.eBodyContext.BodyAxis, True, False)
        ' A half turn about Z and a quarter turn about Y against the position side set the system
        ' used for the purlin cleat.
        BeamRefCs.RotateCSAroundZ(Math.PI)
        BeamRefCs.RotateCSAroundY((Math.PI / 2.0 * m_EavesTiePosistion) * -1.0)

        ' This point is taken after the Z and Y turns and before the turn below undoes the Y turn, so the
        ' tie end lands on the purlin cleat hole line.
        FCInserPoint.setFrom(ConstructionHelpers.ConstructPoint3d(0.0#, m_EB_FIXING_CLEAT_HOLE_DISTANCE, 0))
        FCInserPoint.TransformBy(BeamRefCs.Matrix3d)

        ' The purlin cleat uses the member thickness, the caller's top-bolting choice and the
        ' purlin bolt diameter, and is also kept in the shared FBCleat.
        FixingCleat = CreateFixingCleat(m_Role_Bolts_TIE, BeamRefCs, EavesPurlin, m_MemberThickness, IsBoltingToTopFB, m_PurlinBoltsDiameter, CreatedObjects)


        FixingCleat.IsMainPart = True
        FixingCleat.MainPartPrefix = CStr(m_Rule("ETRestraintBracketPrefix").Value)
        CreatedObjects.Add(FixingCleat)

        m_FBCleat = FixingCleat
        m_IsFBCleat = True

        ' Reverses the quarter turn about Y before the tie is created, so the tie is built in the
        ' system that has only the half turn about Z.
        BeamRefCs.RotateCSAroundY(Math.PI / 2.0 * m_EavesTiePosistion)

        ' The tie runs from the bracket-side point to the purlin cleat point, with its top centre
        ' line as the reference axis.
        TieRefline = m_Joint.CreateStraightBeam(m_EavesTieTypeNameText, m_EavesTieSectionName, m_Role_EavesTie, EavesTieInsPoint, FCInserPoint, BeamRefCs)
        TieRefline.SetBeamRefAxis(AstSTEELAUTOMATIONLib.eProfRefAxis.PROF_AXIS_TOP_CL_AXIS)
        TieRefline.Material = EavesBraceMaterial
        TieRefline.Coating = EavesBraceCoating
        TieRefline.Denotation = EavesBraceName
        TieRefline.ItemNumber = EavesBraceCommodity
        TieRefline.IsMainPart = True
        TieRefline.MainPartPrefix = CStr(m_Rule("EavesTiePrefix").Value)

        'Create the beam shortening
        EaveBeamming = New plane
        ' NewCs X runs along the tie, so both cut planes are square to the tie.
        pointOrigin = New Point3d
        CreationNormal = New Vector3d
        NewCs = New CS3d
        NewCs = TieRefline.getSysCSStart
        pointOrigin.setFrom(TieRefline.StartPoint())
        CreationNormal.setFrom(NewCs.XAxis())
        CreationNormal.Normalize()
        ' The start cut sits the end distance plus TieLength from the start, e.g. end distance 20
        ' and TieLength 40 put it 60 in; with a fixing bracket, TieLength 0 gives 20.
        CreationNormal.Multiply(m_EAVES_TIE_END_DISTANCE + TieLength)
        pointOrigin.Add(CreationNormal)
        EaveBeamming.CreateFromPointAndNormal(pointOrigin, NewCs.XAxis())
        CreatedObjects.Add(TieRefline.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.BEAM_BA_END, EaveBeamming))

        pointOrigin.setFrom(TieRefline.EndPoint())
        CreationNormal.Normalize()
        ' The end cut sits the end distance back from the end point along the same axis.
        CreationNormal.Multiply(-m_EAVES_TIE_END_DISTANCE)
        pointOrigin.Add(CreationNormal)
        EaveBeamming.CreateFromPointAndNormal(pointOrigin, NewCs.XAxis())
        CreatedObjects.Add(TieRefline.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.BEAM_BB_END, EaveBeamming))

        CreatedObjects.Add(TieRefline)
        '''''''''''''''''''''
        '' BOLTS
        NewCs.Origin = TieRefline.StartPoint()
        ' The quarter turn about X sets the bolt direction; the X shift puts the group's centre
        ' half of TieLength from the tie start, e.g. 20 for 40.
        NewCs.RotateCSAroundX(Math.PI / 2.0)
        NewCs.TranslateCS(ConstructionHelpers.ConstructVector3d(TieLength / 2.0, 0, 0))

        ' The restraint bracket gets two bolts TieLength apart and the fixing bracket one bolt,
        ' each joining the tie to its bracket.
        Bolt = m_Joint.CreateBoltInfinitMid(m_Role_Bolts_TIE, EavesTieBoltsMaterial, EavesTieBoltsType, TieLength, 0, NumOfBolts, 1, CType(m_ETBoltsDiameter, Double), NewCs)

        Bolt.BoltSet = EavesTieBoltsAssembly
        Bolt.SetHoleTolerance(2.0, True)
        BoltedPartsArray.Add(TieRefline)
        Bolt.Connect(BoltedPartsArray)

        CreatedObjects.Add(Bolt)


        ' Only the origin moves, so the end bolt keeps the turned orientation of the start bolt.
        NewCs.Origin = TieRefline.EndPoint()

        ' One bolt at the tie end, joining the tie to the purlin cleat through a new two-part
        ' array.
        Bolt = m_Joint.CreateBoltInfinitMid(m_Role_Bolts_TIE, EavesTieBoltsMaterial, EavesTieBoltsType, 0, 0, 1, 1, CType(m_ETBoltsDiameter, Double), NewCs)

        Bolt.BoltSet = EavesTieBoltsAssembly
        Bolt.SetHoleTolerance(2.0, True)
        BoltedPartsArray = m_Joint.CreateObjectsArray


        BoltedPartsArray.Add(TieRefline)
        BoltedPartsArray.Add(FixingCleat)
        Bolt.Connect(BoltedPartsArray)

        CreatedObjects.Add(Bolt)
    End Sub
End Class
