' Stands in for the release helper of the external "Uc" control library (ControlManagerModule),
' which is not available; ComCollection.Dispose calls it for every item it drops.
Imports System.Runtime.InteropServices

Namespace Uc
    Public Module ControlManagerModule

        ''' <summary>
        ''' Releases the runtime callable wrapper of an object that came from COM. Managed objects
        ''' (the wrappers of this assembly) and Nothing are left to the garbage collector.
        ''' </summary>
        Public Sub ReleaseComControl(ByVal obj As Object)
            If obj IsNot Nothing AndAlso Marshal.IsComObject(obj) Then
                Marshal.ReleaseComObject(obj)
            End If
        End Sub

    End Module
End Namespace
