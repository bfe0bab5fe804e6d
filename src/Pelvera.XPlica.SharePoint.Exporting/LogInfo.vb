' Holds the state of one export log entry as a hierarchy of positions: source library, destination
' library, destination location, source item, then the item serial with its source and destination
' URLs, and finally the version and its outcome. Setting any level resets every level below it
' through a chain of property setters, so callers set positions from the top down before recording
' the item, version and result. Clear and SetError reset the outcome fields, and the two-argument
' SetItem numbers items in sequence.
#Region " Imports "

Imports System
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

#End Region

#Region " File Configuration "

Public Class LogInfo

#Region " Member Variables "

    Private mintSourceLibraryIndex As Integer
    Private mintDestinationLibraryIndex As Integer
    Private mintDestinationLocationIndex As Integer
    Private mintSourceLibraryItemIndex As Integer

    ''' <summary>
    ''' The serial changes only through the SetItem overloads, because its property is read-only.
    ''' </summary>
    Private mlngItemSNo As Long

    Private mintVersionNumber As Integer

    Private mstrSource As String

    Private mstrDestination As String
    Private mintDestinationVersionNumber As Integer

    Private mstrRemarks As String
    Private mstrRPCError As String
    Private mintResult As Integer

    Private mdblSize As Double

#End Region

#Region " Properties "

    Public Property SourceLibraryIndex() As Integer
        Get
            Return mintSourceLibraryIndex
        End Get
        Set(ByVal Value As Integer)
            mintSourceLibraryIndex = Value
            ' Assigning through the property rather than the field starts the reset cascade.
            ' Destination library, destination location and source item index all become 0, and
            ' the serial, source and destination are cleared.
            DestinationLibraryIndex = 0
        End Set
    End Property

    Public Property DestinationLibraryIndex() As Integer
        Get
            Return mintDestinationLibraryIndex
        End Get
        Set(ByVal Value As Integer)
            mintDestinationLibraryIndex = Value
            DestinationLocationIndex = 0
        End Set
    End Property

    Public Property DestinationLocationIndex() As Integer
        Get
            Return mintDestinationLocationIndex
        End Get
        Set(ByVal Value As Integer)
            mintDestinationLocationIndex = Value
            SourceLibraryItemIndex = 0
        End Set
    End Property

    Public Property SourceLibraryItemIndex() As Integer
        Get
            Return mintSourceLibraryItemIndex
        End Get
        Set(ByVal Value As Integer)
            mintSourceLibraryItemIndex = Value
            ' Ends the cascade by zeroing the serial, so the next two-argument SetItem call yields
            ' serial 1.
            SetItem(0, "", "")
        End Set
    End Property

    Public ReadOnly Property ItemSNo() As Long
        Get
            Return mlngItemSNo
        End Get
    End Property

    Public Property VersionNumber() As Integer
        Get
            Return mintVersionNumber
        End Get
        Set(ByVal Value As Integer)
            mintVersionNumber = Value
            ' Each new version starts with blank outcome fields. Result becomes 0 here, unlike
            ' Clear, which sets it to 1.
            mintDestinationVersionNumber = 0
            mstrRemarks = ""
            mstrRPCError = ""
            mintResult = 0
            mdblSize = 0
        End Set
    End Property

    Public ReadOnly Property Source() As String
        Get
            Return mstrSource
        End Get
    End Property

    Public ReadOnly Property Destination() As String
        Get
            Return mstrDestination
        End Get
    End Property

    Public Property DestinationVersionNumber() As Integer
        Get
            Return mintDestinationVersionNumber
        End Get
        Set(ByVal Value As Integer)
            mintDestinationVersionNumber = Value
        End Set
    End Property

    Public Property Remarks() As String
        Get
            Return mstrRemarks
        End Get
        Set(ByVal Value As String)
            mstrRemarks = Value
        End Set
    End Property

    Public Property RPCError() As String
        Get
            Return mstrRPCError
        End Get
        Set(ByVal Value As String)
            mstrRPCError = Value
        End Set
    End Property

    Public Property Result() As Integer
        Get
            Return mintResult
        End Get
        Set(ByVal Value As Integer)
            mintResult = Value
        End Set
    End Property

    Public Property Size() As Double
        Get
            Return mdblSize
        End Get
        Set(ByVal Value As Double)
            mdblSize = Value
        End Set
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Resets the outcome fields with Result 1, the opposite of SetError's -1. Version, item and
    ''' position fields are left unchanged.
    ''' </summary>
    Public Sub Clear()

        mstrRemarks = ""
        mintResult = 1
        mstrRPCError = ""
        mdblSize = 0

    End Sub

#End Region

#Region " Item Methods "

    ''' <summary>
    ''' Sets an explicit serial. The Integer argument widens to the Long field.
    ''' </summary>
    Public Sub SetItem(ByVal ExportItemSNo As Integer, ByVal SourceURL As String, _
    ByVal DestinationURL As String)

        mlngItemSNo = ExportItemSNo
        mstrSource = SourceURL
        mstrDestination = DestinationURL

    End Sub

    Public Sub SetItem(ByVal SourceURL As String, ByVal DestinationURL As String)

        ' Auto-numbers from the current serial. For example, after SetItem(5, a, b), this call
        ' records serial 6.
        mlngItemSNo = mlngItemSNo + 1
        mstrSource = SourceURL
        mstrDestination = DestinationURL

    End Sub

    ''' <summary>
    ''' Marks the entry as failed with Result -1 and a size of 0, and keeps the given remarks and
    ''' RPC text.
    ''' </summary>
    Public Sub SetError(ByVal Remarks As String, ByVal RPCResult As String)

        mintResult = -1
        mstrRemarks = Remarks
        mstrRPCError = RPCResult
        mdblSize = 0

    End Sub

#End Region

End Class

#End Region
