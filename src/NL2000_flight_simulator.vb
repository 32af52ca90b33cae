''' <summary>
''' Public fields describing one simulator; only SimulatorType is set by the constructor, and the
''' rest, including the scenery.cfg handler, stay unset until assigned.
''' </summary>
Public Class NL2000_flight_simulator

    Public SimulatorType As NL2000_enums.FLIGHT_SIMULATORS
    Public DataPath As String
    Public FsCfgFileName As String
    Public SceneryCfgFileName As String
    Public RegistryKeyName As String
    Public SavedFlightPath As String
    Public SceneryCfgHandler As FS_SceneryCfg_Handler

    Public ExePath As String
    ''' <summary>
    ''' Nullable, so Nothing can mean the state is unknown.
    ''' </summary>
    Public IsActive As Boolean?
    Public TmpActive As Boolean?

    Public Sub New(ByVal flightSimulatorType As NL2000_enums.FLIGHT_SIMULATORS)
        MyBase.New()
        Me.SimulatorType = flightSimulatorType
    End Sub

End Class
