Imports System.Runtime.CompilerServices

Namespace Interfaces

    ''' <summary>
    ''' Display information of a plug-in, as plug-in choosers show it.
    ''' </summary>
    Public Module PlugInExtensions

        ''' <summary>
        ''' The framework interfaces that give a plug-in its category, in order of precedence.
        ''' </summary>
        Private ReadOnly c_Categories As Type() = {GetType(IExport), GetType(IImport), GetType(ITransformer), _
                                                   GetType(ICommunicator), GetType(IDataFilter), GetType(IDataDesigner), _
                                                   GetType(IDataFilterDesigner)}

        ''' <summary>
        ''' The plug-in's implementation type.
        ''' </summary>
        <Extension()> _
        Public Function GetPlatformType(ByVal plugIn As IPlugIn) As Type
            Return plugIn.GetType()
        End Function

        ''' <summary>
        ''' 48×48 image of the plug-in: the icon of its assembly file, or a blank image.
        ''' </summary>
        <Extension()> _
        Public Function ImageRepresentation(ByVal plugIn As IPlugIn) As Image
            Dim image As New Bitmap(48, 48)
            Try
                Dim location As String = plugIn.GetType().Assembly.Location
                If Not String.IsNullOrEmpty(location) Then
                    Using icon As Icon = Icon.ExtractAssociatedIcon(location)
                        If icon IsNot Nothing Then
                            Using g As Graphics = Graphics.FromImage(image)
                                g.DrawIcon(icon, New Rectangle(0, 0, 48, 48))
                            End Using
                        End If
                    End Using
                End If
            Catch ex As ArgumentException
            Catch ex As IO.IOException
            Catch ex As NotImplementedException
            End Try
            Return image
        End Function

        ''' <summary>
        ''' The framework interface that groups the plug-in (IPlugIn if none applies).
        ''' </summary>
        <Extension()> _
        Public Function Category(ByVal plugIn As IPlugIn) As Type
            For Each t As Type In c_Categories
                If t.IsInstanceOfType(plugIn) Then Return t
            Next
            Return GetType(IPlugIn)
        End Function

        ''' <summary>
        ''' Header text of the plug-in's category.
        ''' </summary>
        <Extension()> _
        Public Function CategoryName(ByVal plugIn As IPlugIn) As String
            Dim name As String = Category(plugIn).Name
            ' IExport gives "Export", IDataFilterDesigner gives "DataFilterDesigner".
            If name.Length > 1 AndAlso name.StartsWith("I", StringComparison.Ordinal) Then name = name.Substring(1)
            Return name
        End Function

        ''' <summary>
        ''' The name shown to users: the plug-in's Name, or its type name if it has none.
        ''' </summary>
        <Extension()> _
        Public Function HumanName(ByVal plugIn As IPlugIn) As String
            If String.IsNullOrEmpty(plugIn.Name) Then Return plugIn.GetType().Name
            Return plugIn.Name
        End Function

    End Module

End Namespace
