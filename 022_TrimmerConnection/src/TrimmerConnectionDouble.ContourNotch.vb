' Cuts a rectangular notch into one end of a secondary beam by building the corners in a local
' frame, moving them into model space and keeping the new notch in the result list.
Option Strict Off
Option Explicit On
Imports System.Math
Imports ASBaseLibrary.SDNFManagement.Attributes
Imports ASBaseLibrary
Imports BoltLibrary
Imports WeldLibrary
Imports ASBaseLibrary.SDNFManagement
Imports AstSTEELAUTOMATIONLib
Partial Public Class TrimmerConnectionDouble
    Inherits ASBaseLibrary.ASRuleBase

#Region "Gloabal Variable"
#End Region

#Region "private Method"

    ''' <summary>
    ''' Width runs along CS's X axis and Depth along its Y axis, starting at CS's origin; tempEnd
    ''' selects which beam end is notched.
    ''' </summary>
    Private Sub CreateContour(ByVal SecMem As AstSTEELAUTOMATIONLib.StraightBeam, ByVal Width As Double, ByVal Depth As Double, ByVal CS As DSCGEOMCOMLib.CS3d, ByVal tempEnd As AstSTEELAUTOMATIONLib.BeamEnd)
        Dim BeamContour As DSCGEOMCOMLib.Point3dArray
        BeamContour = New DSCGEOMCOMLib.Point3dArray
        Dim tempBCN As AstSTEELAUTOMATIONLib.BeamContourNotch
        Dim tempRole As AstSTEELAUTOMATIONLib.Role

        Dim p1 As DSCGEOMCOMLib.Point3d
        p1 = New DSCGEOMCOMLib.Point3d()

        ' The corners follow the rectangle's edge in order; for example, Width 50 and Depth 20
        ' give (0,0), (50,0), (50,20) and (0,20).
        p1.Create(0, 0, 0)

        Dim p As DSCGEOMCOMLib.Point3d
        p = New DSCGEOMCOMLib.Point3d()

        p.Create(Width, 0, 0)

        Dim p2 As DSCGEOMCOMLib.Point3d
        p2 = New DSCGEOMCOMLib.Point3d()

        p2.Create(Width, Depth, 0)

        Dim p3 As DSCGEOMCOMLib.Point3d
        p3 = New DSCGEOMCOMLib.Point3d()

        p3.Create(0, Depth, 0)
        ' CS's matrix maps the local rectangle into model coordinates.
        p1.TransformBy(CS.Matrix3d)
        p.TransformBy(CS.Matrix3d)
        p2.TransformBy(CS.Matrix3d)
        p3.TransformBy(CS.Matrix3d)

        BeamContour.Add(p1)
        BeamContour.Add(p)
        BeamContour.Add(p2)
        BeamContour.Add(p3)

        ' The notch gets a role named Not_Visible, and CS's Z axis, which is normal to the
        ' rectangle's plane, is passed along with the contour.
        tempRole = ConstructRole("Not_Visible", CInt(AstSTEELAUTOMATIONLib.eClassType.AstConstructRole), False)
        ''Cut the Secondary Member

        tempBCN = SecMem.addBeamContourNotch(tempRole, tempEnd, BeamContour, CS.ZAxis)
        ' The created notch is added to m_ResultObjects.
        m_ResultObjects.Add(tempBCN)

    End Sub

#End Region
End Class
