' Exposes the stored settings of the anti-sag side rail component as typed properties, with no
' fields of their own. Each getter looks up an entry by a fixed string key through the object's
' default indexer and converts its Value with CStr, CInt or CDbl. Each setter writes the new value
' to the same keyed entry unchanged, so a get after a set goes through that same entry. The keys
' cover an eaves brace cleat, a strut end cleat, a diagonal brace and its heavy form, bolts, and
' an upper and a lower weld. The properties are independent of each other, so they can be called
' in any order.
Imports System.Drawing
Imports System.Security.AccessControl
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCODBCCOMLib
Imports DSCGEOMCOMLib
Partial Public Class ZenreNiaSideRailAntiSagNew
    Inherits ASBaseLibrary.SideAntiSagBase2

#Region "Properties"

    ''Property Accessors  -- Auto buildable
#Region "AA_Properties_Accessors"
    ''' <summary>
    ''' The property name drops "Model" while its key keeps it, so the string key alone decides
    ''' which entry is used and renaming the property does not move the data. For example, setting
    ''' EavesBraceCleatRoleName to "R1" stores "R1" under "EavesBraceCleatModelRoleName", and the
    ''' getter reads it back from there.
    ''' </summary>
    Public Property EavesBraceCleatRoleName As String
        Get
            Return CStr(Me("EavesBraceCleatModelRoleName").Value)
        End Get
        Set(Value As String)
            Me("EavesBraceCleatModelRoleName").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' Here the key and the property name match exactly, and the getter's CStr turns whatever the
    ''' entry holds into text.
    ''' </summary>
    Public Property EavesBraceCleatOthers As String
        Get
            Return CStr(Me("EavesBraceCleatOthers").Value)
        End Get
        Set(Value As String)
            Me("EavesBraceCleatOthers").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The strut end cleat settings repeat the cleat pattern, each reading and writing its own key
    ''' under the same conversion rules.
    ''' </summary>
    Public Property StrutEndCleatMaterial As String
        Get
            Return CStr(Me("StrutEndCleatMaterial").Value)
        End Get
        Set(Value As String)
            Me("StrutEndCleatMaterial").Value = Value
        End Set
    End Property
    Public Property StrutEndCleatCoating As String
        Get
            Return CStr(Me("StrutEndCleatCoating").Value)
        End Get
        Set(Value As String)
            Me("StrutEndCleatCoating").Value = Value
        End Set
    End Property
    Public Property StrutEndCleatName As String
        Get
            Return CStr(Me("StrutEndCleatName").Value)
        End Get
        Set(Value As String)
            Me("StrutEndCleatName").Value = Value
        End Set
    End Property
    Public Property StrutEndCleatCommodity As String
        Get
            Return CStr(Me("StrutEndCleatCommodity").Value)
        End Get
        Set(Value As String)
            Me("StrutEndCleatCommodity").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' As with the eaves brace cleat, the role name key carries "Model" and the property name does
    ''' not, so code that reads the entry by key must use "StrutEndCleatModelRoleName".
    ''' </summary>
    Public Property StrutEndCleatRoleName As String
        Get
            Return CStr(Me("StrutEndCleatModelRoleName").Value)
        End Get
        Set(Value As String)
            Me("StrutEndCleatModelRoleName").Value = Value
        End Set
    End Property
    Public Property StrutEndCleatOthers As String
        Get
            Return CStr(Me("StrutEndCleatOthers").Value)
        End Get
        Set(Value As String)
            Me("StrutEndCleatOthers").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The diagonal brace settings add a Prefix entry beside the fields the cleat settings share.
    ''' </summary>
    Public Property DiagonalBraceMaterial As String
        Get
            Return CStr(Me("DiagonalBraceMaterial").Value)
        End Get
        Set(Value As String)
            Me("DiagonalBraceMaterial").Value = Value
        End Set
    End Property
    Public Property DiagonalBraceCoating As String
        Get
            Return CStr(Me("DiagonalBraceCoating").Value)
        End Get
        Set(Value As String)
            Me("DiagonalBraceCoating").Value = Value
        End Set
    End Property
    Public Property DiagonalBraceName As String
        Get
            Return CStr(Me("DiagonalBraceName").Value)
        End Get
        Set(Value As String)
            Me("DiagonalBraceName").Value = Value
        End Set
    End Property
    Public Property DiagonalBraceCommodity As String
        Get
            Return CStr(Me("DiagonalBraceCommodity").Value)
        End Get
        Set(Value As String)
            Me("DiagonalBraceCommodity").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The prefix is kept as plain text; nothing here checks its length or content before storing
    ''' it.
    ''' </summary>
    Public Property DiagonalBracePrefix As String
        Get
            Return CStr(Me("DiagonalBracePrefix").Value)
        End Get
        Set(Value As String)
            Me("DiagonalBracePrefix").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' Another role name whose key adds "Model": a value set here lands under
    ''' "DiagonalBraceModelRoleName".
    ''' </summary>
    Public Property DiagonalBraceRoleName As String
        Get
            Return CStr(Me("DiagonalBraceModelRoleName").Value)
        End Get
        Set(Value As String)
            Me("DiagonalBraceModelRoleName").Value = Value
        End Set
    End Property
    Public Property DiagonalBraceOthers As String
        Get
            Return CStr(Me("DiagonalBraceOthers").Value)
        End Get
        Set(Value As String)
            Me("DiagonalBraceOthers").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The heavy brace keys contain parentheses, as in "DiagonalBrace(Heavy)Material", which a
    ''' Visual Basic identifier cannot hold, so the property spells the group DiagonalBraceHeavy
    ''' while the key must keep the parentheses exactly.
    ''' </summary>
    Public Property DiagonalBraceHeavyMaterial As String
        Get
            Return CStr(Me("DiagonalBrace(Heavy)Material").Value)
        End Get
        Set(Value As String)
            Me("DiagonalBrace(Heavy)Material").Value = Value
        End Set
    End Property
    Public Property DiagonalBraceHeavyCoating As String
        Get
            Return CStr(Me("DiagonalBrace(Heavy)Coating").Value)
        End Get
        Set(Value As String)
            Me("DiagonalBrace(Heavy)Coating").Value = Value
        End Set
    End Property
    Public Property DiagonalBraceHeavyName As String
        Get
            Return CStr(Me("DiagonalBrace(Heavy)Name").Value)
        End Get
        Set(Value As String)
            Me("DiagonalBrace(Heavy)Name").Value = Value
        End Set
    End Property
    Public Property DiagonalBraceHeavyCommodity As String
        Get
            Return CStr(Me("DiagonalBrace(Heavy)Commodity").Value)
        End Get
        Set(Value As String)
            Me("DiagonalBrace(Heavy)Commodity").Value = Value
        End Set
    End Property
    Public Property DiagonalBraceHeavyPrefix As String
        Get
            Return CStr(Me("DiagonalBrace(Heavy)Prefix").Value)
        End Get
        Set(Value As String)
            Me("DiagonalBrace(Heavy)Prefix").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' This key combines both renamings: "Heavy" sits inside parentheses and "Model" is added,
    ''' giving "DiagonalBrace(Heavy)ModelRoleName".
    ''' </summary>
    Public Property DiagonalBraceHeavyRoleName As String
        Get
            Return CStr(Me("DiagonalBrace(Heavy)ModelRoleName").Value)
        End Get
        Set(Value As String)
            Me("DiagonalBrace(Heavy)ModelRoleName").Value = Value
        End Set
    End Property
    Public Property DiagonalBraceHeavyOthers As String
        Get
            Return CStr(Me("DiagonalBrace(Heavy)Others").Value)
        End Get
        Set(Value As String)
            Me("DiagonalBrace(Heavy)Others").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The bolt settings are all strings whose keys match the property names, including
    ''' BoltsModelRoleName, which keeps "Model" on both sides.
    ''' </summary>
    Public Property BoltsType As String
        Get
            Return CStr(Me("BoltsType").Value)
        End Get
        Set(Value As String)
            Me("BoltsType").Value = Value
        End Set
    End Property
    Public Property BoltsGrade As String
        Get
            Return CStr(Me("BoltsGrade").Value)
        End Get
        Set(Value As String)
            Me("BoltsGrade").Value = Value
        End Set
    End Property
    Public Property BoltsAssembly As String
        Get
            Return CStr(Me("BoltsAssembly").Value)
        End Get
        Set(Value As String)
            Me("BoltsAssembly").Value = Value
        End Set
    End Property
    Public Property BoltsCoating As String
        Get
            Return CStr(Me("BoltsCoating").Value)
        End Get
        Set(Value As String)
            Me("BoltsCoating").Value = Value
        End Set
    End Property
    Public Property BoltsModelRoleName As String
        Get
            Return CStr(Me("BoltsModelRoleName").Value)
        End Get
        Set(Value As String)
            Me("BoltsModelRoleName").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The weld settings mix Integer, Double and String values. CInt rounds a fractional stored
    ''' value to the nearest even integer at .5, so 2.5 reads as 2 and 3.5 as 4. It throws
    ''' InvalidCastException when the entry holds text that is not a number.
    ''' </summary>
    Public Property UpperWeldType As Integer
        Get
            Return CInt(Me("UpperWeldType").Value)
        End Get
        Set(Value As Integer)
            Me("UpperWeldType").Value = Value
        End Set
    End Property
    Public Property UpperWeldSurfaceShape As Integer
        Get
            Return CInt(Me("UpperWeldSurfaceShape").Value)
        End Get
        Set(Value As Integer)
            Me("UpperWeldSurfaceShape").Value = Value
        End Set
    End Property
    Public Property UpperWeldPreparation As Integer
        Get
            Return CInt(Me("UpperWeldPreparation").Value)
        End Get
        Set(Value As Integer)
            Me("UpperWeldPreparation").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' CDbl parses a text entry using the current culture, so "2,5" and "2.5" can read differently
    ''' depending on system settings. The setter stores the Double as given.
    ''' </summary>
    Public Property UpperWeldSize As Double
        Get
            Return CDbl(Me("UpperWeldSize").Value)
        End Get
        Set(Value As Double)
            Me("UpperWeldSize").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The lower weld settings mirror the upper weld's type, surface shape, preparation and size,
    ''' each under its own key, so changing one weld never touches the other.
    ''' </summary>
    Public Property LowerWeldType As Integer
        Get
            Return CInt(Me("LowerWeldType").Value)
        End Get
        Set(Value As Integer)
            Me("LowerWeldType").Value = Value
        End Set
    End Property
    Public Property LowerWeldSurfaceShape As Integer
        Get
            Return CInt(Me("LowerWeldSurfaceShape").Value)
        End Get
        Set(Value As Integer)
            Me("LowerWeldSurfaceShape").Value = Value
        End Set
    End Property
    Public Property LowerWeldPreparation As Integer
        Get
            Return CInt(Me("LowerWeldPreparation").Value)
        End Get
        Set(Value As Integer)
            Me("LowerWeldPreparation").Value = Value
        End Set
    End Property
    Public Property LowerWeldSize As Double
        Get
            Return CDbl(Me("LowerWeldSize").Value)
        End Get
        Set(Value As Double)
            Me("LowerWeldSize").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' This Double has no upper weld counterpart. It is stored as given, with no check against
    ''' either weld size.
    ''' </summary>
    Public Property LowerWeldDistanceFromUpper As Double
        Get
            Return CDbl(Me("LowerWeldDistanceFromUpper").Value)
        End Get
        Set(Value As Double)
            Me("LowerWeldDistanceFromUpper").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other weld settings, the location is text, so the getter applies CStr rather than
    ''' a numeric conversion.
    ''' </summary>
    Public Property WeldLocation As String
        Get
            Return CStr(Me("WeldLocation").Value)
        End Get
        Set(Value As String)
            Me("WeldLocation").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The single weld length follows the same CDbl rule as the weld sizes.
    ''' </summary>
    Public Property WeldSingleLength As Double
        Get
            Return CDbl(Me("WeldSingleLength").Value)
        End Get
        Set(Value As Double)
            Me("WeldSingleLength").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The continuous setting is an Integer rather than a Boolean. Any integer written is stored as
    ''' is, and the getter does not limit it to particular values.
    ''' </summary>
    Public Property WeldContinuous As Integer
        Get
            Return CInt(Me("WeldContinuous").Value)
        End Get
        Set(Value As Integer)
            Me("WeldContinuous").Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The weld text is the last accessor and is read and written like the other string settings.
    ''' </summary>
    Public Property WeldText As String
        Get
            Return CStr(Me("WeldText").Value)
        End Get
        Set(Value As String)
            Me("WeldText").Value = Value
        End Set
    End Property
#End Region


#End Region

End Class
