Option Strict On
Option Explicit On

''' <summary>Current status object.</summary>
''' <remarks>Properties indicate the current status of the exporting process.</remarks>
Public Class CurrentStatus
    ''' <exclude/>
    Friend mstrAction As String
    ''' <exclude/>
    Friend mstrSource As String
    ''' <exclude/>
    Friend mstrDestination As String
    ''' <exclude/>
    Friend msngCurrentCompleted As Double
    ''' <exclude/>
    Friend msngOverallCompleted As Double
    ''' <exclude/>
    Friend msngOverallTotal As Double
    ''' <exclude/>
    Friend msngCurrentTotal As Double
    ''' <summary>Creates a new current status object.</summary>
    ''' <remarks>Properties indicate the current status of the exporting process.</remarks>
    Public Sub New()
        ' Strings start empty rather than Nothing, so callers can read Action, Source and
        ' Destination before any task has begun.
        mstrAction = ""
        mstrSource = ""
        mstrDestination = ""
        msngCurrentCompleted = 0
        msngOverallCompleted = 0
        ' Totals default to 100 so that completed values can be given directly as percentages,
        ' for example 25 completed of 100 gives 25.
        msngOverallTotal = 100
        msngCurrentTotal = 100
    End Sub
    ''' <summary>Gets the track completion percentage.</summary>
    ''' <returns>Percentage (Double)</returns>
    ''' <remarks>Properties indicate the current status of the exporting process.</remarks>
    Public Function OverallPercentage() As Double
        ' A zero total returns 0 instead of dividing; in Double arithmetic that division would
        ' give NaN or Infinity rather than throw.
        If msngOverallTotal = 0 Then
            Return 0
        Else
            ' For example, 3 completed of a total of 12 gives 25. Nothing is clamped, so
            ' completed above total gives more than 100.
            Return (Me.msngOverallCompleted / msngOverallTotal) * 100
        End If
    End Function
    ''' <summary>Gets the current task completion percentage.</summary>
    ''' <value>Percentage (Double)</value>
    ''' <remarks>Properties indicate the current status of the exporting process.</remarks>
    Public ReadOnly Property Percentage() As Double
        Get
            ' Same zero guard as OverallPercentage, applied to the current task's total.
            If msngCurrentTotal = 0 Then
                Return 0
            Else
                Return (Me.msngCurrentCompleted / msngCurrentTotal) * 100
            End If
        End Get
    End Property
    ''' <summary>Gets the type of the current task.</summary>
    ''' <value>Type of the current task</value>
    ''' <remarks>Properties indicate the current status of the exporting process.</remarks>
    Public ReadOnly Property Action() As String
        Get
            Return mstrAction
        End Get
    End Property
    ''' <summary>Gets the path related with the current task.</summary>
    ''' <value>Path related with the current task</value>
    ''' <remarks>Properties indicate the current status of the exporting process.</remarks>
    Public ReadOnly Property Source() As String
        Get
            Return mstrSource
        End Get
    End Property
    ''' <summary>Gets the destination for the files and folders copied to.</summary>
    ''' <value>Destination for the files and folders are copied to</value>
    ''' <remarks>Properties indicate the current status of the exporting process.</remarks>
    Public ReadOnly Property Destination() As String
        Get
            Return mstrDestination
        End Get
    End Property
End Class
