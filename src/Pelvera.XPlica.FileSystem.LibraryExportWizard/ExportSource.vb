' **********************************************************************
'  Module Name  : ExportSource
'  Description  : Represents export source
'  Date Created : 02-Apr-2006
' **********************************************************************

Public Structure ExportSource

#Region " Variables Declaration "

    ''' <summary>
    ''' Library URL the source belongs to. ExportSourceListSorter orders by this field.
    ''' </summary>
    Public ListUrl As String
    ''' <summary>
    ''' Individual source URL. It is the ExportSourceSorter key and the text returned by ToString.
    ''' </summary>
    Public SourceUrl As String

#End Region

#Region " Constructors "

    Public Sub New(ByVal listUrl As String, ByVal sourceUrl As String)
        Me.ListUrl = listUrl
        Me.SourceUrl = sourceUrl
    End Sub

#End Region

#Region " Method Overriding "

    ''' <summary>
    ''' The text form is only SourceUrl, so ListUrl does not appear when the value is shown as a
    ''' string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return SourceUrl
    End Function

#End Region

End Structure
