Imports System.Drawing.Drawing2D

Namespace DefaultUI

    ''' <summary>
    ''' Finds the reference controls around a control.
    ''' </summary>
    Friend NotInheritable Class UIHelper

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The ReferenceTable that holds the focus inside ctrl, or that contains ctrl; Nothing if none.
        ''' </summary>
        Public Shared Function GetParentReferenceTable(ByVal ctrl As Control) As ReferenceTable
            ' Down through the active controls
            Dim c As Control = ctrl
            While c IsNot Nothing
                If TypeOf c Is ReferenceTable Then Return DirectCast(c, ReferenceTable)
                Dim container As ContainerControl = TryCast(c, ContainerControl)
                If container Is Nothing Then Exit While
                c = container.ActiveControl
            End While
            ' A child table that contains the focus
            If ctrl IsNot Nothing Then
                For Each child As Control In ctrl.Controls
                    If TypeOf child Is ReferenceTable AndAlso child.ContainsFocus Then Return DirectCast(child, ReferenceTable)
                Next
            End If
            ' Up through the parents
            c = ctrl
            While c IsNot Nothing
                If TypeOf c Is ReferenceTable Then Return DirectCast(c, ReferenceTable)
                c = c.Parent
            End While
            Return Nothing
        End Function

        ''' <summary>
        ''' The ReferenceTable inside viewer that shows tbl; Nothing if none does.
        ''' </summary>
        Public Shared Function GetReferenceTableForTable(ByVal tbl As Common.Table, ByVal viewer As Control) As ReferenceTable
            If viewer Is Nothing Then Return Nothing
            For Each child As Control In viewer.Controls
                Dim rt As ReferenceTable = TryCast(child, ReferenceTable)
                If rt IsNot Nothing AndAlso rt.Table Is tbl Then Return rt
                rt = GetReferenceTableForTable(tbl, child)
                If rt IsNot Nothing Then Return rt
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The ReferenceViewer that contains ctrl; Nothing if none.
        ''' </summary>
        Public Shared Function GetParentReferenceViewer(ByVal ctrl As Control) As ReferenceViewer
            Dim c As Control = ctrl
            While c IsNot Nothing
                If TypeOf c Is ReferenceViewer Then Return DirectCast(c, ReferenceViewer)
                c = c.Parent
            End While
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Pen and combined path of a relation line.
    ''' </summary>
    Friend Class PenInfo

        Private m_Pen As Pen = New Pen(Color.DimGray, 1.5F)
        Private m_Path As New GraphicsPath

        Public Property Pen() As Pen
            Get
                Return m_Pen
            End Get
            Set(ByVal value As Pen)
                m_Pen = value
            End Set
        End Property

        ''' <summary>
        ''' All paths added so far, each kept as its own figure.
        ''' </summary>
        Public ReadOnly Property Path() As GraphicsPath
            Get
                Return m_Path
            End Get
        End Property

        Public Sub AddPath(ByVal path As GraphicsPath)
            m_Path.AddPath(path, False)
        End Sub

    End Class

    ''' <summary>
    ''' Layout constants of the reference diagram.
    ''' </summary>
    Friend NotInheritable Class ReferenceTypeInfo

        Private Sub New()
        End Sub

        ''' <summary>Horizontal stub length of a relation line, in pixels.</summary>
        Public Const BREAK_LENGTH As Integer = 12

    End Class

End Namespace

Namespace Global.Jalnoto.Rennovex.Framework.Common

    ''' <summary>
    ''' Reference type of a table that is reached through another table (neither primary, parent nor child).
    ''' </summary>
    Friend Class ReferencedThroughReferenceType
        Inherits Global.Jalnoto.Rennovex.Framework.Core.UI.DefaultUI.ReferenceType

        Public Sub New()
            MyBase.New("Column", False)
        End Sub

    End Class

End Namespace
