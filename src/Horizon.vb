''' <summary>
''' Groups data-only classes that hold values but run no logic. Wrapper classes expose a results
''' list of item classes, and each item points to detail classes such as MachineBase, UserBase or
''' vcdata. Because these classes are nested, outside code names them through the outer class, for
''' example Horizon.Pools. Any value that is not a list or a nested class is typed String, including
''' counts and flags, so callers must parse numbers and booleans themselves.
''' </summary>
Public Class Horizon
    Public Class desktop_pools
        ''' <summary>
        ''' results starts as an empty list rather than Nothing, so a new instance can be looped
        ''' over at once; each entry pairs an ID with a Pool summary in desktopSummaryData.
        ''' </summary>
        Public Property results As New List(Of Pools)
        Public Property ID As String
    End Class
    Public Class Pools
        Public Property ID As String
        Public Property desktopSummaryData As Pool

    End Class
    Public Class User
        Public Property results As New List(Of UserData)

    End Class
    Public Class machines
        ''' <summary>
        ''' The empty parentheses after results and ID declare no parameters, so these behave as
        ''' ordinary properties, the same as in the classes without them.
        ''' </summary>
        Public Property results() As New List(Of MachineData)
        Public Property ID() As String
    End Class
    Public Class machinesinpool
        Public Property results() As New List(Of MachineDataPool)
        Public Property ID() As String
    End Class
    Public Class MachineData
        Public Property id() As String
        ''' <summary>
        ''' All four properties share the MachineBase type, so name, state and assigned users are
        ''' read the same way whichever of them a record fills.
        ''' </summary>
        Public Property machinebase As MachineBase
        Public Property desktopdata As MachineBase
        Public Property data As MachineBase
        Public Property base As MachineBase
    End Class
    Public Class PoolEnts
        Public Property results As New List(Of poolentresults)


    End Class
    Public Class poolentresults
        Public Property id As String
    End Class
    Public Class MachineDataPool
        Public Property id() As String
        Public Property PoolMachineInfo As MachineBase
    End Class
    Public Class MachineBase
        Public Property name As String
        Public Property type As String
        Public Property agentversion As String
        Public Property basicState As String
        ''' <summary>
        ''' The list is created empty, so a machine with no assigned users yields a count of zero
        ''' instead of Nothing.
        ''' </summary>
        Public Property assignedUserNames As New List(Of String)
        Public Property desktopname As String
    End Class
    Public Class AssignmentGroup
        Public Property id As String
        ''' <summary>
        ''' The base details sit one level down, so a group's name is read as
        ''' AssignmentGroupBase.name.
        ''' </summary>
        Public Property AssignmentGroupBase As AGBase

    End Class
    Public Class PoolUnique
        Public Property isUnique As String
    End Class
    Public Class ConnectionServers
        Public Property id As String
        Public Property general As CSGen
    End Class
    Public Class CSGen
        Public Property localConnectionServer As String
        Public Property version As String
    End Class
    Public Class AGBase
        Public Property name As String
        Public Property description As String
    End Class
    Public Class UserData
        Public Property id As String
        Public Property base As UserBase
    End Class
    Public Class UserBase
        Public Property domain As String
        Public Property loginname As String
    End Class
    Public Class PoolDetails
        Public Property PoolBaseInfo As PoolBase
        Public Property desktopSettings As dtsettings
        Public Property source As String
        Public Property type As String
        Public Property manualdesktopdata As ManualDesktopSource
        ''' <summary>
        ''' numMachines and numSessions are strings, so they must be converted before any comparison
        ''' or arithmetic.
        ''' </summary>
        Public Property numMachines As String
        Public Property numSessions As String
    End Class
    Public Class ManualDesktopSource
        Public Property userAssignment As UserAssignmentInfo
    End Class
    Public Class UserAssignmentInfo
        Public Property userAssignment As String
        Public Property automaticAssignment As String
    End Class
    Public Class PoolBase
        Public Property name As String
        Public Property displayname As String
    End Class
    Public Class dtsettings
        Public Property enabled As String
        Public Property displayprotocolsettings As DisplayProtocolSettings
    End Class
    Public Class DisplayProtocolSettings
        Public Property defaultDisplayProtocol As String
        Public Property allowUsersToChooseProtocol As String
        Public Property enableHTMLAccess As String
        Public Property enableCollaboration As String
    End Class
    ''' <summary>
    ''' Pool keeps enabled, userAssignment and the counts as flat fields, while PoolDetails spreads
    ''' the same kinds of values across dtsettings and ManualDesktopSource.
    ''' </summary>
    Public Class Pool
        Public Property name As String
        Public Property enabled As String
        Public Property source As String
        Public Property type As String
        Public Property userAssignment As String
        Public Property numMachines As String
        Public Property numSessions As String

    End Class
    Public Class Pool_IC
        Public Property id As String
        Public Property PoolNameInfo As Base
        ''' <summary>
        ''' The path values are reached through automatedDesktopData.virtualCenterNamesData; addata
        ''' reaches the same vcextended shape through virtualCenterProvisioningSettings.
        ''' </summary>
        Public Property automatedDesktopData As vcextended
    End Class
    Public Class Base
        Public Property name As String
    End Class
    Public Class vcextended
        Public Property virtualCenterNamesData As vcdata
    End Class
    Public Class vcdata
        Public Property parentVmPath As String
        Public Property snapshotPath As String
        Public Property hostOrClusterPath As String
        Public Property datacenterPath As String
    End Class
    Public Class addata
        Public Property virtualCenterProvisioningSettings As vcextended
    End Class
    Public Class VirtualCenterSpec
        ''' <summary>
        ''' Unlike the results lists, serverSpec is not initialized, so it stays Nothing until it is
        ''' assigned and must be checked before looping.
        ''' </summary>
        Public Property serverSpec As List(Of serverSpec)
    End Class
    Public Class serverSpec
        Public Property serverName As String
        Public Property serverType As String
    End Class
    Public Class dtdata
        Public Property name As String
    End Class
    Public Class dtresults
        ''' <summary>
        ''' dtresults wraps a single dtdata rather than a list, so it yields one name per instance.
        ''' </summary>
        Public Property DesktopDataInfo As dtdata
    End Class
End Class
