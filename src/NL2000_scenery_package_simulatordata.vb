' Records whether a package is supported, active and flagged with a warning for one simulator,
' which is fixed at construction. Support gates activation: an unsupported entry always reads as
' inactive, whatever order the setters run in.
Imports IWshRuntimeLibrary
Imports System.Security.Cryptography
Imports ICSharpCode
Public Class NL2000_scenery_package_simulatordata

    Private mySimulator As FLIGHT_SIMULATORS
    ''' <summary>
    ''' Starts True, so a new entry can be activated without setting support first.
    ''' </summary>
    Private mySimulatorSupported As Boolean = True
    Private myActive As Boolean
    Private myWarning As Boolean
    Public ReadOnly Property Simulator As FLIGHT_SIMULATORS
        Get
            Return mySimulator
        End Get
    End Property

    Public Property SimulatorSupported As Boolean
        Get
            Return mySimulatorSupported
        End Get
        Set(value As Boolean)
            mySimulatorSupported = value
            ' Restoring support later leaves IsActive False; it must be set again.
            If mySimulatorSupported = False Then
                myActive = False
            End If
        End Set
    End Property

    Public Property IsActive As Boolean
        Get
            Return myActive
        End Get
        Set(value As Boolean)
            If mySimulatorSupported = True Then
                myActive = value
            Else
                ' For example, IsActive = True on an unsupported entry stores False.
                myActive = False
            End If

        End Set
    End Property

    Public Property Warning As Boolean
        Get
            Return myWarning
        End Get
        Set(value As Boolean)
            myWarning = value

        End Set
    End Property

    Public Sub New(ByVal simulator As FLIGHT_SIMULATORS)
        mySimulator = simulator


    End Sub

End Class
