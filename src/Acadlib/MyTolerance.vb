' Supplies one shared AutoCAD geometry tolerance of 0.0001 for both vector and point equality,
' built once with the class; Tol returns that same instance every time.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Acadlib

Public Class MyTolerance
    Private Const EQUAL_VECTOR As Double = 0.0001
    Private Const EQUAL_POINT As Double = 0.0001

    Private Shared m_oTolerance As Autodesk.AutoCAD.Geometry.Tolerance = New Autodesk.AutoCAD.Geometry.Tolerance(EQUAL_VECTOR, EQUAL_POINT)

#Region "Properties"

    Public Shared ReadOnly Property Tol() As Autodesk.AutoCAD.Geometry.Tolerance
        Get
            Tol = m_oTolerance
        End Get
    End Property
#End Region

End Class

End Namespace
