Option Strict On
Option Explicit On

Imports Microsoft.SharePoint
Imports Pelvera.SharePoint.Browsing

''' <summary>
''' Columns collection class.
''' </summary>
''' <remarks>Only needed when exporting items from a list to a file.</remarks>
Public Class Columns
    Inherits System.Collections.CollectionBase
    Implements System.ICloneable
    ''' <summary>Gets a Column object by its position.</summary>
    ''' <param name="Index">Index of the column item to get.</param>
    ''' <value>Column object</value>
    ''' <remarks>Only needed when exporting items from a list to a file.</remarks> 
    Default Public ReadOnly Property Item(ByVal Index As Integer) As Column
        Get
            ' Throws ArgumentOutOfRangeException when Index is below zero or not less than
            ' Count.
            Return DirectCast(InnerList(Index), Column)
        End Get
    End Property
    ''' <exclude/>
    Friend Sub New()

    End Sub
    ''' <summary>Adds a column to the collection of columns to export.</summary>
    ''' <param name="ColumnInternalName">Internal name of the column</param>
    ''' <param name="ColumnDisplayName">Display name of the column</param>
    ''' <returns>Column object</returns>
    ''' <remarks>Only needed when exporting items from a list to a file.</remarks> 
    Public Function Add(ByVal ColumnInternalName As String, ByVal ColumnDisplayName As String) As Column
        ' No duplicate check is made, so the same internal name can be added twice and will
        ' appear twice in ToArray.
        Dim objColumn As New Column(ColumnInternalName, ColumnDisplayName)
        InnerList.Add(objColumn)
        Return objColumn
    End Function
    ''' <exclude/>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim objColumns As New Columns
        Dim objColumn As Column
        ' Only the names are carried over because the copy is built through Add; a type set by
        ' SetType is not copied, so call SetType again on the clone.
        For Each objColumn In InnerList
            objColumns.Add(objColumn.InternalName, objColumn.DisplayName)
        Next
        Return objColumns
    End Function
    ''' <exclude/>
    Public Sub CopyTo(ByVal AobjColumns As Columns)
        ' The target's existing columns are removed first, so afterwards it holds exactly this
        ' collection's names, in this order.
        AobjColumns.Clear()
        Dim objColumn As Column
        For Each objColumn In InnerList
            AobjColumns.Add(objColumn.InternalName, objColumn.DisplayName)
        Next
    End Sub
    ''' <exclude/>
    Public Function ToArray() As String()
        Dim intCount As Integer
        Dim objColumn As Column
        ' On an empty collection the upper bound is -1, which gives a zero-length array rather
        ' than an error.
        Dim strInternalNames(InnerList.Count - 1) As String
        intCount = 0
        For Each objColumn In InnerList
            ' Order follows insertion order, matching Item(Index).
            strInternalNames(intCount) = objColumn.InternalName
            intCount = intCount + 1
        Next
        Return strInternalNames
    End Function
End Class

''' <summary>
''' Column class.
''' </summary>
''' <remarks>Only needed when exporting items from a list to a file.</remarks>
Public Class Column
    ''' <exclude/>
    Private mstrDisplayName As String
    ''' <exclude/>
    Private mstrInternalName As String
    ''' <exclude/>
    Private mstrType As String
    ''' <exclude/>
    Private mSPFieldType As SPFieldType
    ''' <summary>Gets the display name of this column.</summary>
    ''' <value>Display name of the column</value>
    ''' <remarks>Only needed when exporting items from a list to a file.</remarks>
    Public ReadOnly Property DisplayName() As String
        Get
            Return mstrDisplayName
        End Get
    End Property
    ''' <summary>Gets the internal name of this column.</summary>
    ''' <value>Internal name of the column</value>
    ''' <remarks>Only needed when exporting items from a list to a file.</remarks>
    Public ReadOnly Property InternalName() As String
        Get
            Return mstrInternalName
        End Get
    End Property
    ''' <summary>Gets the type of the column data (FPSE).</summary>
    ''' <value>The type of the column data (FPSE)</value>
    ''' <remarks>FPSE format is used by FrontPage Server Extensions.</remarks>
    Public ReadOnly Property FPSEDataType() As String
        Get
            ' Returns Nothing until SetType has been called, and an empty string for field
            ' types SetType does not map.
            Return mstrType
        End Get
    End Property
    ''' <summary>Gets the type of this column.</summary>
    ''' <value>SPFieldType object</value>
    ''' <remarks>Needed when exporting list views to a file.</remarks>
    Public ReadOnly Property DataType() As SPFieldType
        Get
            ' Holds the default value 0 of SPFieldType until SetType has been called.
            Return mSPFieldType
        End Get
    End Property
    ''' <summary>Column object.</summary>
    ''' <param name="ColumnInternalName">Internal name of the column</param>
    ''' <param name="ColumnDisplayName">Display name of the column</param>
    ''' <remarks>Only needed when exporting items from a list to a file.</remarks>
    Friend Sub New(ByVal ColumnInternalName As String, ByVal ColumnDisplayName As String)
        mstrDisplayName = ColumnDisplayName
        mstrInternalName = ColumnInternalName
    End Sub
    ''' <exclude/>
    Public Sub CopyTo(ByVal AobjColumn As Column)
        ' Only the names are copied; the target keeps whatever type it already had.
        AobjColumn.mstrDisplayName = mstrDisplayName
        AobjColumn.mstrInternalName = mstrInternalName
    End Sub
    ''' <exclude/>
    Public Sub SetType(ByVal ColumnType As SPFieldType)
        mSPFieldType = ColumnType
        ' Lookup shares the numeric code with Integer, Number and Currency, while User and URL
        ' share the text code with Text and Choice.
        Select Case ColumnType
            Case SPFieldType.Boolean
                mstrType = "BW"
            Case SPFieldType.Text, SPFieldType.Note, SPFieldType.Choice, SPFieldType.URL, SPFieldType.MultiChoice, SPFieldType.User
                mstrType = "SW"
            Case SPFieldType.Integer, SPFieldType.Lookup, SPFieldType.Number, SPFieldType.Currency
                mstrType = "IW"
            Case SPFieldType.DateTime
                mstrType = "TW"
            ' Any unlisted field type gets an empty code, and the previous code is
            ' overwritten.
            Case Else
                mstrType = ""
        End Select
    End Sub
End Class
