Option Infer On
Option Strict On

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Namespace Model

    ''''' <summary>
    ''''' A UI Model for the profile configuration
    ''''' </summary>
    <System.ComponentModel.DefaultProperty("Item")> _
    Public Class ProfileConfigurationModel
        Inherits BaseModel

        ''' <summary>
        ''' The framework is passed unchanged to BaseModel.
        ''' </summary>
        Public Sub New(ByVal framework As RennovexFramework)
            MyBase.New(framework)
        End Sub

#Region "Profile Class"

        ''' <summary>
        ''' A nested class that adapts the profile configuration to INotifyPropertyChanged 
        ''' </summary>
        ''' <remarks>It implements the 
        ''' INotifyPropertyChanged interface so the bindings can recognize that the
        ''' profile has changed or will change values.</remarks>
        Private Class ObservableProfile
            Inherits ProfileConfiguration
            Implements INotifyPropertyChanged

            Public Overrides ReadOnly Property ItemKeys(ByVal section As String) As System.Collections.Generic.IList(Of String)
                Get
                    Return MyBase.ItemKeys(section)
                End Get
            End Property

            Public Overrides Property Parameter(ByVal key As Jalnoto.Rennovex.Framework.Core.Interfaces.IParameter) As Object
                Get
                    Return MyBase.Parameter(key)
                End Get
                Set(ByVal value As Object)
                    ' Changing a parameter raises no PropertyChanged, so bound screens are not
                    ' told.
                    MyBase.Parameter(key) = value
                End Set
            End Property

            Public Overrides Property Parameter(ByVal key As String) As Object
                Get
                    Return MyBase.Parameter(key)
                End Get
                Set(ByVal value As Object)
                    ' Same as the IParameter overload: no notification.
                    MyBase.Parameter(key) = value
                End Set
            End Property

            Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

            Private Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
                ' RaiseEvent does nothing when no handler is attached.
                RaiseEvent PropertyChanged(Me, e)
            End Sub

#Region "Observable Properties"
            Public Overrides ReadOnly Property Communicators() As System.Collections.Generic.IList(Of Jalnoto.Rennovex.Framework.Core.Interfaces.ICommunicator)
                Get
                    ' Changes made inside the returned lists raise no PropertyChanged.
                    Return MyBase.Communicators
                End Get
            End Property

            Public Overrides Property ConfigurationData() As String
                Get
                    Return MyBase.ConfigurationData
                End Get
                Set(ByVal Value As String)
                    MyBase.ConfigurationData = Value
                    ' Raised after the base assignment, so handlers read the new value. If the
                    ' base setter throws, no event is raised.
                    Me.OnPropertyChanged(New PropertyChangedEventArgs("ConfigurationData"))
                End Set
            End Property

            Public Overrides ReadOnly Property InvalidPlugIns() As System.Collections.Generic.ICollection(Of String)
                Get
                    Return MyBase.InvalidPlugIns
                End Get
            End Property

            ''' <summary>
            ''' Default property, so profile(section, key) means Item.
            ''' </summary>
            Default Public Overrides Property Item(ByVal section As String, ByVal key As String) As String
                Get
                    Return MyBase.Item(section, key)
                End Get
                Set(ByVal value As String)
                    ' Item changes raise no notification.
                    MyBase.Item(section, key) = value
                End Set
            End Property

            Public Overrides ReadOnly Property SupportedParameters() As System.Collections.ObjectModel.ReadOnlyCollection(Of Jalnoto.Rennovex.Framework.Core.Interfaces.IParameter)
                Get
                    Return MyBase.SupportedParameters
                End Get
            End Property

            Public Overrides ReadOnly Property Transformers() As System.Collections.Generic.IList(Of Jalnoto.Rennovex.Framework.Core.Interfaces.ITransformer)
                Get
                    Return MyBase.Transformers
                End Get
            End Property
#End Region

        End Class


#End Region

    End Class

End Namespace
