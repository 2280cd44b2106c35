Imports ASBaseLibrary

Public Class AstCADSRuleBase
    Inherits ASBaseLibrary.ASRuleBase


    Private m_ResultObjects As AstSTEELAUTOMATIONLib.AstObjectsArr
    Private m_QueryObjects As AstSTEELAUTOMATIONLib.AstObjectsArr
    Protected m_BoltsAdditionalGripLenghts(,) As Double
    Private m_IsTopBraceInversed As Boolean = False
    Private m_ManufacturerName As String
    Private m_IsRoof As Boolean = False
    Private m_EavesTieCleats(3) As AstSTEELAUTOMATIONLib.StraightBeam
    Private m_RidgeTieCleats(3) As AstSTEELAUTOMATIONLib.StraightBeam
    '******************************************************************************
    '* Name   - EavesTieCleats
    '*
    '* Type   - Property
    '*
    '* Inputs - The index number of the eaves tie cleat which is required.
    '*
    '* Output - The required eaves tie cleat.
    '*
    '* Note    The eaves tie clacts alows the eaves ties to be joined to a SC cleat
    '*         supported on the column plane and to another cleat attached to the main
    '*         rafter member at the appropriate purlin row locations. There are two set
    '*         of such cleats for purpose purposes as the left hand side and right hand
    '*         side eaves tie needs to be fixed with the main rafter individually and
    '*         each sucg SC card  cleas needs to be joined separately to a joint cleat
    '*         fixed to the rafter. Up to four eave tie can be allowed FOR THE NUMBER OF
    '*         PURLIN ROWS
    '*
    '*****************************************************************************
    Friend Property EavesTieCleats(ByVal CurrentRow As Integer) As AstSTEELAUTOMATIONLib.StraightBeam
        Get
            EavesTieCleats = m_EavesTieCleats(CurrentRow)
        End Get
        Set(ByVal Value As AstSTEELAUTOMATIONLib.StraightBeam)
            m_EavesTieCleats(CurrentRow) = Value
        End Set
    End Property
    Friend Property RidgeTieCleats(ByVal CurrentRow As Integer) As AstSTEELAUTOMATIONLib.StraightBeam
        Get
            Return m_RidgeTieCleats(CurrentRow)
        End Get
        Set(ByVal Value As AstSTEELAUTOMATIONLib.StraightBeam)
            m_RidgeTieCleats(CurrentRow) = Value
        End Set
    End Property
    '******************************************************************************
    '* Name   - IsRoof
    '*
    '* Type   - Property
    '*
    '* Inputs - None
    '*
    '* Output - The required Boolean value
    '*
    '* Note    This property deternmines whether the whole anti-sag functionality
    '*         is applicable to Roof or Wall.
    '*
    '******************************************************************************
    Friend Property IsRoof() As Boolean
        Get
            Return m_IsRoof
        End Get
        Set(ByVal Value As Boolean)
            m_IsRoof = Value
        End Set
    End Property
    '******************************************************************************
    '* Name   - ManufacturerName
    '*
    '* Type   - Property
    '*
    '* Inputs - None
    '*
    '* Output - The required string value
    '*
    '* Note    This property is used to show that which selcction table is connected
    '*         to the software for diagonal brace and purlin connection.
    '*
    '******************************************************************************
    Friend Property ManufacturerName() As String
        Get
            Return m_ManufacturerName
        End Get
        Set(ByVal Value As String)
            m_ManufacturerName = Value
        End Set
    End Property
    '******************************************************************************
    '* Name   - IsTopBraceInversed
    '*
    '* Type   - Property
    '*
    '* Inputs - None
    '*
    '* Output - The required Boolean value
    '*
    '* Note    Anti Sag Purlin Type II demand the SC card at the top purlin row
    '*         instead of purlin row and the diagonal brace type A attached on the
    '*         other side of the member web. SC card should be attached on the member
    '*         web
    '*
    '******************************************************************************
    Friend Property IsTopBraceInversed() As Boolean
        Get
            Return m_IsTopBraceInversed
        End Get
        Set(ByVal Value As Boolean)
            m_IsTopBraceInversed = Value
        End Set
    End Property
    '******************************************************************************
    '* Name   - BoltsAdditionalGripLenghts
    '*
    '* Type   - Property
    '*
    '* Inputs - x & y coordinates for the bolt
    '*
    '* Output - None
    '*
    '* Note    This property returns the additional grip length required for any bolt
    '*         join brace (or any other member) with other members
    '*
    '******************************************************************************
    Friend Property BoltsAdditionalGripLenghts(ByVal x As Integer, ByVal y As Integer) As Double
        Get
            BoltsAdditionalGripLenghts = m_BoltsAdditionalGripLenghts(x, y)
        End Get
        Set(ByVal Value As Double)
            m_BoltsAdditionalGripLenghts(x, y) = Value
        End Set
    End Property
    '******************************************************************************
    '* Name   - QueryObjects
    '*
    '* Type   - Property
    '*
    '* Inputs - None
    '*
    '* Output - The object array to be Queried
    '*
    '* Note    This property makes the collection of objects that need to be
    '*         queried in addition to those objects within the UserControl
    '*     To retrieve the object array.
    '*
    '******************************************************************************
    Protected ReadOnly Property QueryObjects() As AstSTEELAUTOMATIONLib.AstObjectsArr
        Get
            Return m_QueryObjects
        End Get
    End Property
    ''******************************************************************************
    ''* Name   - ResultObjects
    ''*
    ''* Type   - Property
    ''*
    ''* Inputs - None
    ''*
    ''* Output - The object array to be Created
    ''*
    ''* Note    This property makes the collection of objects that need to be created
    ''*         in addition to those objects within the dialog box. To retrieve the
    ''*         object array.
    ''*
    ''******************************************************************************
    Public ReadOnly Property ResultObjects() As AstSTEELAUTOMATIONLib.AstObjectsArr
        Get
            Return m_ResultObjects
        End Get
    End Property
    '*************************************************************************
    '* Name:   CreateObjects
    '* Type:   Member Procedure
    '* Inputs: None
    '* Output: None
    '*
    '* Note - This procedure manages the objects to be created in the derived
    '*        rule. This is done by dimensioning a new object array collection
    '*    and then calling the appropriate procedure to fill this array.
    '*    This base procedure should be overridden in the derived class to
    '*        make this procedure fill the object array used elsewhere.
    '*************************************************************************
    Public Overrides Sub CreateObjects()
        Try
            MyBase.CreateObjects()

            'make the object allocation
            m_ResultObjects = ThisJoint.CreateObjectsArray()

            'Create the objects involved
            CreateMyObjects()

            ThisJoint.CreatedObjects = m_ResultObjects
            ThisJoint.SaveData(Me)

            Dialogs.UpdateDisplays()
        Catch ex As Exception
            'show the created objects so far - for the undo process
            If Not m_ResultObjects Is Nothing Then
                If m_ResultObjects.Count > 0 Then ThisJoint.CreatedObjects = m_ResultObjects
            End If
            Throw New ASBaseLibrary.CancelRuleException()
        End Try

    End Sub
    '*************************************************************************
    '* Name:   Query
    '* Type:   Member Procedure
    '* Inputs: pUI - The User Interface Item
    '* Output: None
    '*
    '* Note - This procedure is used to intitialise all the objects to
    '*        be queried in the user interface.
    '*      As usual, this is done by constructing a new object array
    '*    collection.
    '*      This procedure should not need to be overridden, provided the
    '*    'MyQuery' method is overridden.
    '*************************************************************************


    Public Overrides Sub Query(ByVal pAstUI As AstSTEELAUTOMATIONLib.AstUI)

        'make the query object array
        m_QueryObjects = ThisJoint.CreateObjectsArray()

        'call the query logic
        MyBase.Query(pAstUI)

        'define the objects to be queried
        MyQuery(pAstUI)

    End Sub
    '*************************************************************************
    '* Name:   CreateMyObjects
    '* Type:   Member Procedure
    '* Inputs: None
    '* Output: None
    '*
    '* Note - This procedure, which should be overridden in the derived
    '*    class which will actually contain the functionality originally
    '*    in rule Create Procedure. All object creation should be done using
    '*    normal AUI calls.
    '*      The objects created in addition to those in the user interface
    '*    should also then be added to the object array to be displayed.
    '*************************************************************************
    Overridable Sub CreateMyObjects()
    End Sub
    '*************************************************************************
    '* Name:   MyQuery
    '* Type:   Member Procedure
    '* Inputs: pUI - The user interface item
    '* Output: None
    '*
    '* Note - This procedure, which should be overridden in the derived
    '*    class, actually contains the functionality originally
    '*    in rule Query Procedure. All objects to be queried that are not in
    '*        the user interface should go in the query object array
    '*    'QueryObjectsArray'
    '*************************************************************************
    Overridable Sub MyQuery(ByVal pAstUI As AstSTEELAUTOMATIONLib.AstUI)
    End Sub
End Class
