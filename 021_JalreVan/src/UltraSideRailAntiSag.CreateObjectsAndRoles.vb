' Builds this joint's model objects on top of what the base class creates. It sets up the bolt,
' plate and weld roles and resizes the per-rail cleat and bolt arrays before
' PRIRORACreateSideRailObjects runs. The eaves brace cleats and ResultObjects are then merged into
' one array that becomes the joint's created objects, after which the data is saved and the
' displays refreshed. A COM error is shown and rethrown unchanged, while any other error is shown
' and replaced by CancelRuleException.
Imports System.Math
Imports ASBaseLibrary.CRoofPurlinBase
Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary.RidgeAntiSagBase
Imports ASBaseLibrary.RoofAntiSagBase1
Imports AstSTEELAUTOMATIONLib
Imports System.Windows.Forms
Imports ASBaseLibrary

Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2


    Public Overrides Sub CreateObjects()

        Try


            MyBase.CreateObjects()


            ' The array starts empty here, so the merge further down collects only what is added
            ' to it during this call.
            m_EavesBraceCleats = ThisJoint.CreateObjectsArray
            PRIRORACreateAllRoles()
            ' ReDim without Preserve discards earlier contents, and its bounds are upper bounds.
            ' For example, NumberOfRails = 4 gives 5 by 4 cleat and end-bolt arrays and an 11 by 4
            ' m_StrutFixingBolts.
            ReDim m_BottomCleats(NumberOfRails, 3)
            ReDim m_TopCleats(NumberOfRails, 3)
            ReDim m_TSEndBolts(NumberOfRails, 3)
            ReDim m_StrutFixingBolts(10, NumberOfRails - 1)
            IsPCRdrawn = False
            PRIRORACreateSideRailObjects()
            SideRailStrutTypeOld = SideRailStrutType
            Dim allObjects As AstObjectsArr
            allObjects = ThisJoint.CreateObjectsArray
            ' The eaves brace cleats are added before ResultObjects, so they come first in the
            ' joint's created objects.
            For Each oOBJ As IAstObject In CType(m_EavesBraceCleats, IAstObjectsArr)
                allObjects.Add(oOBJ)
            Next
            For Each oOBJ As IAstObject In CType(ResultObjects, IAstObjectsArr)
                allObjects.Add(oOBJ)
            Next
            ThisJoint.CreatedObjects = allObjects
            ThisJoint.SaveData(Me)
            Dialogs.UpdateDisplays()

        Catch ex As System.Runtime.InteropServices.COMException
            MsgBox(ex.Message, vbExclamation, ApplicationTitle)
            Throw ex
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation, ApplicationTitle)
            Throw New CancelRuleException
        End Try
    End Sub

    Private Sub PRIRORACreateAllRoles()
        m_BoltsRole = ConstructRole(BoltsModelRoleName & "#1", eClassType.Bolt_, False)
        ASBaseLibrary.RoofAntiSagBase1.EnableBoltAttributes(m_BoltsRole)
        m_TSBoltsRole = ConstructRole(BoltsModelRoleName & "#7", eClassType.Bolt_, False)
        ASBaseLibrary.RoofAntiSagBase1.EnableBoltAttributes(m_TSBoltsRole)
        m_CSKBoltRole = ConstructRole(BoltsModelRoleName & "#8", eClassType.Bolt_, False)
        ASBaseLibrary.RoofAntiSagBase1.EnableBoltAttributes(m_CSKBoltRole)
        ' Unlike the other two bolt roles, this one also sets Bolt_Consumable to 0.
        m_CSKBoltRole.Attribute(eAttributeCodes.Bolt_Consumable) = 0


        m_PackingPlateRole = ConstructRole("Plate#14", eClassType.Plate_, False)
        ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(m_PackingPlateRole)
        m_WeldsRole = ConstructRole("Weld#15", eClassType.Weld_, False)
        m_WeldsRole.Attribute(eAttributeCodes.Weld_FilletWeldSize) = 1
        m_WeldsRole.Attribute(eAttributeCodes.Weld_AutoScaleToMaterial) = 1
        m_WeldsRole.Attribute(eAttributeCodes.BaseClipUserFld1) = 1


    End Sub

End Class
