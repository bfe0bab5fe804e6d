' Holds an export configuration as a tree of cloneable objects: LibrarySettings lists source
' libraries, each LibrarySetting owns a DestinationLibraryCollection, and each DestinationLibrary
' owns a ColumnSetting and DestinationLocations whose entries hold LibraryItems by source path.
' FileSetting is a separate holder for how an existing file is treated and how checkouts are
' handled. Collections wrap CollectionBase and find entries by a linear scan on a URL or path
' string, returning the first match. Clone builds a new parent and fills it with clones of each
' child, while CopyTo pushes this object's state into an existing target. Dispose on a parent
' removes or clears its children and sets references to Nothing, so a disposed object's child
' properties return Nothing afterwards.
#Region "Imports Directives "
Imports Pelvera.XPlica.SharePoint.ColumnHandler
Imports Pelvera.XPlica.SharePoint.ColumnMapping
Imports Pelvera.XPlica.SharePoint.Administration
#End Region

''' <summary>
''' List of LibrarySetting entries found either by position or by LibraryURL. Add never checks for
''' duplicates, so with two entries sharing a URL the string indexer, Remove(String) and IndexOf
''' only ever reach the first one.
''' </summary>
Public Class LibrarySettings : Inherits CollectionBase : Implements ICloneable


#Region "Variable declaration"
#End Region

#Region "Property(s)"
    ''' <summary>
    ''' The cast cannot fail for entries added through Add. An index outside 0 to Count - 1 makes
    ''' the inner ArrayList throw ArgumentOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As LibrarySetting
        Get
            Return (CType(Me.InnerList(Index), LibrarySetting))
        End Get
    End Property
#End Region

#Region "Method(s)"

    'Create new one and add it
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' The new setting starts with an empty destination collection that the caller fills through
    ''' DestinationLibraries.
    ''' </summary>
    Public Function Add(ByVal LibraryURL As String) As LibrarySetting
        Dim objNewLibrarySetting As LibrarySetting = New LibrarySetting(LibraryURL)
        Me.InnerList.Add(objNewLibrarySetting)
        Return (objNewLibrarySetting)
    End Function

    ''' <summary>
    ''' Stores the given object itself rather than a copy. Clone relies on this to insert freshly
    ''' cloned children.
    ''' </summary>
    Public Function Add(ByVal AnewLibrarySetting As LibrarySetting) As LibrarySetting
        Me.InnerList.Add(AnewLibrarySetting)
        Return (AnewLibrarySetting)
    End Function

    'Remove it the
    Public Sub Remove(ByVal Index As Integer)
        ' Disposing before RemoveAt releases the entry's destination libraries while it is still
        ' reachable. An invalid index throws here, before anything is removed.
        Me.Item(Index).Dispose()
        Me.InnerList.RemoveAt(Index)
    End Sub

    ''' <summary>
    ''' Removes index 0 until Count reaches zero, and each Remove disposes its entry. With three
    ''' entries this makes three Remove(0) calls, and the collection stays usable but empty.
    ''' </summary>
    Public Sub Dispose()
        While Me.Count <> 0
            Remove(0)
        End While
    End Sub
#End Region

#Region "Item based manipulation Method(s), Search"

    ''' <summary>
    ''' Compares with VB string equality and returns the first entry in list order, or Nothing when
    ''' no URL matches.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal LibraryURL As String) As LibrarySetting
        Get
            Dim objLibrarySetting As LibrarySetting

            For Each objLibrarySetting In Me.InnerList
                If objLibrarySetting.LibraryURL = LibraryURL Then
                    Return (objLibrarySetting)
                End If
            Next
            Return (Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The URL must be present. Item returns Nothing for an unknown URL, and the Dispose call that
    ''' follows needs an object.
    ''' </summary>
    Public Sub Remove(ByVal LibraryURL As String)
        Dim objLibrarySetting As LibrarySetting

        objLibrarySetting = Me.Item(LibraryURL)
        objLibrarySetting.Dispose()
        ' ArrayList.Remove takes out the first element equal to this object. LibrarySetting does
        ' not override Equals, so that element is this exact instance.
        Me.InnerList.Remove(objLibrarySetting)
    End Sub

    ''' <summary>
    ''' Counts positions in enumeration order. For URLs a, b, c, asking for "c" returns 2, and
    ''' asking for a missing URL returns -1.
    ''' </summary>
    Public Function IndexOf(ByVal LibraryURL As String) As Integer
        Dim intIndex As Integer = 0
        Dim objLibrarySetting As LibrarySetting

        For Each objLibrarySetting In Me.InnerList
            If objLibrarySetting.LibraryURL = LibraryURL Then
                Return (intIndex)
            End If
            intIndex += 1
        Next
        Return (-1)
    End Function
#End Region

#Region "ICloneable Members"

    ''' <summary>
    ''' Each child is cloned, so adding, removing or editing destinations in the copy leaves the
    ''' original untouched.
    ''' </summary>
    Public Shadows Function Clone() As Object Implements System.ICloneable.Clone
        Dim objNewLibrarySettings As LibrarySettings

        objNewLibrarySettings = New LibrarySettings

        Dim objLibrarySetting As LibrarySetting
        For Each objLibrarySetting In Me.InnerList
            objNewLibrarySettings.Add(objLibrarySetting.Clone)
        Next

        Return (objNewLibrarySettings)
    End Function

#End Region

End Class

''' <summary>
''' One source library, identified by a URL that is fixed at construction, together with the
''' destination libraries it exports to.
''' </summary>
Public Class LibrarySetting : Implements ICloneable

#Region "Variable declaration"
    Private Mstr_LibraryURL As String
    Private Mobj_DestinationLibraries As DestinationLibraryCollection
    ''' <summary>
    ''' Index is held only for callers. Nothing here assigns it, and neither Clone nor CopyTo
    ''' carries it across.
    ''' </summary>
    Private Mstr_Index As Integer
#End Region

#Region "Property(s)"

    Public ReadOnly Property LibraryURL() As String
        Get
            Return (Mstr_LibraryURL)
        End Get
    End Property

    Public ReadOnly Property DestinationLibraries() As DestinationLibraryCollection
        Get
            Return (Mobj_DestinationLibraries)
        End Get
    End Property

    Public Property Index() As Integer
        Get
            Return (Mstr_Index)
        End Get
        Set(ByVal Value As Integer)
            Mstr_Index = Value
        End Set
    End Property
#End Region

#Region "Method(s)"

    'New constructor to intialize instance variables
    Public Sub New(ByVal ALibraryURL As String)
        Mstr_LibraryURL = ALibraryURL

        ' Each setting owns its own collection, so DestinationLibraries is never Nothing until
        ' Dispose runs.
        Mobj_DestinationLibraries = New DestinationLibraryCollection

    End Sub

    'While closing the instance, dispose it.
    Public Sub Dispose()
        ' Disposing the collection disposes each of its DestinationLibrary entries. After this,
        ' DestinationLibraries returns Nothing.
        Mobj_DestinationLibraries.Dispose()
        Mobj_DestinationLibraries = Nothing

    End Sub
#End Region


#Region "ICloneable Members"

    ''' <summary>
    ''' The copy has the same URL and its own deep-cloned destinations. Its Index is left at 0.
    ''' </summary>
    Public Shadows Function Clone() As Object Implements System.ICloneable.Clone
        Dim objNewLibrarySetting As LibrarySetting

        objNewLibrarySetting = New LibrarySetting(Mstr_LibraryURL)
        ' Replaces the empty collection that the constructor just created.
        objNewLibrarySetting.Mobj_DestinationLibraries = Mobj_DestinationLibraries.Clone


        Return (objNewLibrarySetting)
    End Function

#End Region

#Region "Copy to"

    ''' <summary>
    ''' Only the target's destinations are replaced; its URL and Index stay as they were. The target
    ''' must not be disposed, because its current collection is disposed first. Any outside
    ''' reference to that old collection then sees it emptied.
    ''' </summary>
    Public Sub CopyTo(ByVal objNewLibrarySetting As LibrarySetting)
        objNewLibrarySetting.Mobj_DestinationLibraries.Dispose()
        objNewLibrarySetting.Mobj_DestinationLibraries = Nothing

        objNewLibrarySetting.Mobj_DestinationLibraries = Mobj_DestinationLibraries.Clone
    End Sub
#End Region


End Class

''' <summary>
''' List of LibraryItem entries found by position or by Source path. Its removal methods drop
''' entries without any Dispose step, because LibraryItem holds only a string and an integer.
''' </summary>
Public Class LibraryItems : Inherits CollectionBase : Implements ICloneable

#Region "Method(s)"

    Default Public ReadOnly Property Item(ByVal Index As Integer) As LibraryItem
        Get
            Return (CType(Me.InnerList(Index), LibraryItem))
        End Get
    End Property

    'Create new one and add it

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Does not check for duplicates. A repeated path is added again, and only the first copy is
    ''' found by the string indexer, Remove(String) and IndexOf.
    ''' </summary>
    Public Function Add(ByVal SourcePath As String) As LibraryItem
        Dim objNewLibraryItem As LibraryItem

        objNewLibraryItem = New LibraryItem(SourcePath)

        Me.InnerList.Add(objNewLibraryItem)

        Return (objNewLibraryItem)
    End Function

    'Remove it the

    Public Sub Remove(ByVal Index As Integer)
        Me.InnerList.RemoveAt(Index)
    End Sub


#End Region

#Region "ICloneable Members"

    ''' <summary>
    ''' Rebuilds each item from its Source string alone, so every copied item's Index starts at 0
    ''' whatever the original held.
    ''' </summary>
    Public Shadows Function Clone() As Object Implements System.ICloneable.Clone
        Dim objNewLibraryItems As LibraryItems

        objNewLibraryItems = New LibraryItems()

        Dim objLibraryItem As LibraryItem

        For Each objLibraryItem In Me.InnerList
            objNewLibraryItems.Add(objLibraryItem.Source)
        Next

        Return (objNewLibraryItems)
    End Function

#End Region

    ''' <summary>
    ''' Clears the target and then re-adds this list's paths, so the target ends up with exactly
    ''' these paths in this order. Passing this same instance as the target leaves it empty, because
    ''' Clear runs before the loop.
    ''' </summary>
    Public Sub CopyTO(ByVal ObjLibraryItems As LibraryItems)
        Dim objLibraryItem As LibraryItem

        ObjLibraryItems.Clear()
        For Each objLibraryItem In Me.InnerList
            ObjLibraryItems.Add(objLibraryItem.Source)
        Next

    End Sub
#Region "Item and keyBased manipulation Method(s), Search"

    ''' <summary>
    ''' Returns the first item whose Source equals the given path, or Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal ItemURL As String) As LibraryItem

        Get

            Dim objLibraryItem As LibraryItem

            For Each objLibraryItem In Me.InnerList
                If objLibraryItem.Source = ItemURL Then
                    Return (objLibraryItem)
                End If
            Next

            Return (Nothing)
        End Get
    End Property

    ''' <summary>
    ''' For an unknown path Item returns Nothing, and ArrayList.Remove ignores an element it does
    ''' not hold, so nothing changes.
    ''' </summary>
    Public Sub Remove(ByVal ItemURL As String)
        Dim objLibraryItem As LibraryItem

        objLibraryItem = Me.Item(ItemURL)
        Me.InnerList.Remove(objLibraryItem)
    End Sub

    ''' <summary>
    ''' Returns the zero-based position of the first matching path, or -1 when there is none.
    ''' </summary>
    Public Function IndexOf(ByVal ItemURL As String) As Integer
        Dim intIndex As Integer = 0
        Dim objLibraryItem As LibraryItem

        For Each objLibraryItem In Me.InnerList
            If objLibraryItem.Source = ItemURL Then
                Return (intIndex)
            End If
            intIndex += 1
        Next

        Return (-1)
    End Function
#End Region

End Class

''' <summary>
''' A single source path with a caller-maintained Index. Code outside the assembly can obtain
''' instances only through LibraryItems.Add.
''' </summary>
Public Class LibraryItem

#Region "variable declaration"
    Private mstrSourcePath As String
    Private mIntIndex As Integer
#End Region

#Region "Property(s)"

    Public ReadOnly Property Source() As String
        Get
            Return (mstrSourcePath)
        End Get
    End Property


    Friend Sub New(ByVal SourcePath As String)
        mstrSourcePath = SourcePath
    End Sub
#End Region


''' <summary>
''' VB identifiers ignore case, so mintIndex and mIntIndex name the same field.
''' </summary>
Public Property Index() As Integer
   Get
        Return (mintIndex)
    End Get
    Set(ByVal Value As Integer)
        mIntIndex = Value
    End Set
End Property


End Class

''' <summary>
''' Records how an export treats a file that already exists. Two booleans encode three modes, and
''' the SetAs methods keep at most one of them True. The checkout choices are set only by
''' SetAsNewVersion and are reported in full only in new-version mode.
''' </summary>
Public Class FileSetting : Implements ICloneable

#Region "Variable declaration"

    ''' <summary>
    ''' Members take the default values 0, 1 and 2 in declaration order. SameUserOption and ToString
    ''' map them to text.
    ''' </summary>
    Enum CheckedOutBySameUserSetting
        LeaveAsIsIfCheckedOutBySameUser
        CheckInIfCheckedOutBySameUser
        CancelCheckOutIfCheckedOutBySameUser
    End Enum

    ''' <summary>
    ''' The values of DifferentUserAction: 0 leaves the file as it is, 1 cancels the other user's
    ''' checkout.
    ''' </summary>
    Enum CheckedOutByDifferentUserSetting
        LeaveAsIsIfCheckedOutByADifferentUser
        CancelCheckOutIfCheckedOutByADifferentUser
    End Enum

    Private mblnOverWrite As Boolean
    Private mblnNewVersion As Boolean
    Private mEnCheckedOutBySameUserSetting As CheckedOutBySameUserSetting
    ''' <summary>
    ''' True means another user's checkout is cancelled. DifferentUserAction reports it as 1 and
    ''' DifferentUserOption as "CancelCheckOut".
    ''' </summary>
    Private mblnCancelCheckOut_CheckedOutByDifferentUser As Boolean
#End Region

#Region "Property(s)"

    ''' <summary>
    ''' True only when neither flag is set, which is the state of a new instance and the state after
    ''' SetAsLeaveAsIS.
    ''' </summary>
    Public ReadOnly Property IsLeaveAsIs() As Boolean
        Get
            Return Not mblnOverWrite And Not mblnNewVersion
        End Get
    End Property

    Public ReadOnly Property IsOverwrite() As Boolean
        Get
            Return mblnOverWrite
        End Get
    End Property

    Public ReadOnly Property IsNewVersion() As Boolean
        Get
            Return mblnNewVersion
        End Get
    End Property

    ''' <summary>
    ''' Outside new-version mode this returns Nothing, which for an enum is 0, the same as
    ''' LeaveAsIsIfCheckedOutBySameUser. So a caller cannot tell "not applicable" apart from an
    ''' explicit leave-as-is.
    ''' </summary>
    Public ReadOnly Property CheckedOutBySameUserAction() As CheckedOutBySameUserSetting
        Get

            If mblnNewVersion Then
                Return mEnCheckedOutBySameUserSetting
            End If
            Return Nothing

        End Get
    End Property

    ''' <summary>
    ''' Returns the stored flag in every mode, unlike CheckedOutBySameUserAction, which hides its
    ''' value outside new-version mode.
    ''' </summary>
    Public ReadOnly Property CancelCheckOutIfCheckedOutByDifferentUser() As Boolean
        Get
            Return mblnCancelCheckOut_CheckedOutByDifferentUser
        End Get

    End Property

    ''' <summary>
    ''' Overwrite is tested first, so it wins if both flags were ever True. Otherwise the result is
    ''' "CreateNewVersion" or the default "DoNotOverwrite".
    ''' </summary>
    Public ReadOnly Property Action() As String
        Get
            If mblnOverwrite Then
                Return "Overwrite"

            ElseIf mblnNewVersion Then
                Return "CreateNewVersion"
            Else
                Return "DoNotOverwrite"
            End If

        End Get
    End Property

    ''' <summary>
    ''' Maps the stored enum to text whatever the mode. A value outside the three members matches no
    ''' Case, so the getter returns Nothing.
    ''' </summary>
    Public ReadOnly Property SameUserOption() As String
        Get
            Select Case mEnCheckedOutBySameUserSetting
                Case CheckedOutBySameUserSetting.LeaveAsIsIfCheckedOutBySameUser
                    Return "LeaveAsIs"
                Case CheckedOutBySameUserSetting.CheckInIfCheckedOutBySameUser
                    Return "CheckIn"
                Case CheckedOutBySameUserSetting.CancelCheckOutIfCheckedOutBySameUser
                    Return "CancelCheckOut"
            End Select
        End Get
    End Property

    Public ReadOnly Property DifferentUserOption() As String
        Get
            If mblnCancelCheckOut_CheckedOutByDifferentUser Then
                Return "CancelCheckOut"
            Else
                Return "LeaveAsIs"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gives the raw stored value even when new-version mode is off. Compare
    ''' CheckedOutBySameUserAction.
    ''' </summary>
    Public ReadOnly Property SameUserAction() As CheckedOutBySameUserSetting
        Get
            Return mEnCheckedOutBySameUserSetting
        End Get

    End Property

    ''' <summary>
    ''' A numeric form of the different-user flag. Its 0 and 1 line up with the ordinal values of
    ''' CheckedOutByDifferentUserSetting.
    ''' </summary>
    Public ReadOnly Property DifferentUserAction() As Byte
        Get
            If mblnCancelCheckOut_CheckedOutByDifferentUser Then
                Return 1
            Else
                Return 0
            End If
        End Get
    End Property
#End Region

#Region "Method(s)"

    ''' <summary>
    ''' Both flags start False, so a new instance is in leave-as-is mode with the same-user choice
    ''' at 0 and no cancel for a different user.
    ''' </summary>
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Leaves the two checkout choices untouched. SameUserAction and DifferentUserOption keep
    ''' reporting them until SetAsNewVersion overwrites them.
    ''' </summary>
    Public Sub SetAsLeaveAsIS()
        mblnOverWrite = False
        mblnNewVersion = False
    End Sub

    Public Sub SetAsOverwite()
        mblnOverWrite = True
        mblnNewVersion = False
    End Sub

    ''' <summary>
    ''' The only method that writes the checkout choices, and it always writes both.
    ''' </summary>
    Public Sub SetAsNewVersion(ByVal enCheckedOutSameUserOption As CheckedOutBySameUserSetting, ByVal CancelCheckOutIfCheckedOutDifferentUser As Boolean)
        mblnOverWrite = False
        mblnNewVersion = True

        mblnCancelCheckOut_CheckedOutByDifferentUser = CancelCheckOutIfCheckedOutDifferentUser
        mEnCheckedOutBySameUserSetting = enCheckedOutSameUserOption

    End Sub

    ''' <summary>
    ''' Declared without Overrides, so it is reached only through a FileSetting-typed reference; a
    ''' call through Object runs Object.ToString. For new version with CheckIn and
    ''' cancel-for-others, the result is "Create as new version (Same user - Checkin the file &amp;
    ''' create new version, Different user - Cancel Checkout the file &amp; create new version)".
    ''' </summary>
    Public Function ToString() As String
        If mblnOverwrite Then
            Return ("Overwrite")
        ElseIf Not mblnNewVersion Then
            Return ("Do not overwrite")
        Else
            Dim strTempResult As String = "Create as new version (Same user - "

            Select Case mEnCheckedOutBySameUserSetting
                Case CheckedOutBySameUserSetting.LeaveAsIsIfCheckedOutBySameUser
                    strTempResult &= "Leave as is"
                Case CheckedOutBySameUserSetting.CheckInIfCheckedOutBySameUser
                    strTempResult &= "Checkin the file & create new version"
                Case CheckedOutBySameUserSetting.CancelCheckOutIfCheckedOutBySameUser
                    strTempResult &= "Cancel Checkout the file & create new version"
            End Select
            strTempResult &= ", Different user - "

            If mblnCancelCheckOut_CheckedOutByDifferentUser Then
                strTempResult &= "Cancel Checkout the file & create new version"
            Else
                strTempResult &= "Leave as is"
            End If

            strTempResult &= ")"
            Return (strTempResult)
        End If
    End Function

#End Region

#Region "ICloneable Members"

    ''' <summary>
    ''' Copies all four fields, so the clone reports the same mode and checkout choices.
    ''' </summary>
    Public Shadows Function Clone() As Object Implements System.ICloneable.Clone
        Dim objNewFileSetting As FileSetting

        objNewFileSetting = New FileSetting
        objNewFileSetting.mblnCancelCheckOut_CheckedOutByDifferentUser = mblnCancelCheckOut_CheckedOutByDifferentUser
        objNewFileSetting.mblnNewVersion = mblnNewVersion
        objNewFileSetting.mblnOverWrite = mblnOverWrite
        objNewFileSetting.mEnCheckedOutBySameUserSetting = mEnCheckedOutBySameUserSetting

        Return (objNewFileSetting)
    End Function

#End Region

    ''' <summary>
    ''' Writes the same four fields into an existing object, so every holder of that reference sees
    ''' the new settings.
    ''' </summary>
    Public Sub CopyTo(ByVal AobjFileSetting As FileSetting)
        AobjFileSetting.mblnCancelCheckOut_CheckedOutByDifferentUser = mblnCancelCheckOut_CheckedOutByDifferentUser
        AobjFileSetting.mblnNewVersion = mblnNewVersion
        AobjFileSetting.mblnOverWrite = mblnOverWrite
        AobjFileSetting.mEnCheckedOutBySameUserSetting = mEnCheckedOutBySameUserSetting

    End Sub

End Class

''' <summary>
''' List of DestinationLocation entries found by position or by DestinationLocationURL. The first
''' match wins because Add allows duplicate URLs.
''' </summary>
Public Class DestinationLocations : Inherits CollectionBase : Implements ICloneable

#Region "Method(s)"
    Default Public ReadOnly Property Item(ByVal Index As Integer) As DestinationLocation
        Get
            Return (CType(Me.InnerList(Index), DestinationLocation))
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal LocationURL As String) As DestinationLocation
        Get
            Dim objDestinationLocation As DestinationLocation

            For Each objDestinationLocation In Me.InnerList
                If objDestinationLocation.DestinationLocationURL = LocationURL Then
                    Return (objDestinationLocation)
                End If
            Next
            Return (Nothing)
        End Get
    End Property


    Friend Sub New()
    End Sub

    Public Function Add(ByVal DestinationLocationURL As String) As DestinationLocation
        Dim objNewDestinationLocation As DestinationLocation

        objNewDestinationLocation = New DestinationLocation(DestinationLocationURL)
        Me.InnerList.Add(objNewDestinationLocation)
        Return (objNewDestinationLocation)
    End Function

    Public Function Add(ByVal AnewDestinationLocation As DestinationLocation) As DestinationLocation
        Me.InnerList.Add(AnewDestinationLocation)
        Return (AnewDestinationLocation)
    End Function

    Public Sub Remove(ByVal Index As Integer)
        ' Clears the location's item list before removing it. An invalid index throws before the
        ' list changes.
        Me.Item(Index).Dispose()
        Me.InnerList.RemoveAt(Index)
    End Sub

    ''' <summary>
    ''' The URL must be present. Item returns Nothing otherwise, and the Dispose call needs an
    ''' object.
    ''' </summary>
    Public Sub Remove(ByVal LocationURL As String)
        Dim objDestinationLocation As DestinationLocation

        objDestinationLocation = Me.Item(LocationURL)
        objDestinationLocation.Dispose()
        Me.InnerList.Remove(objDestinationLocation)
    End Sub

    ''' <summary>
    ''' Returns the zero-based position of the first matching URL, or -1.
    ''' </summary>
    Public Function IndexOf(ByVal LocationURL As String) As Integer
        Dim intIndex As Integer = 0
        Dim objDestinationLocation As DestinationLocation

        For Each objDestinationLocation In Me.InnerList
            If objDestinationLocation.DestinationLocationURL = LocationURL Then
                Return (intIndex)
            End If
            intIndex += 1
        Next
        Return (-1)
    End Function


#End Region

#Region "ICloneable Members"

    Public Shadows Function Clone() As Object Implements System.ICloneable.Clone
        Dim objNewDestinationLocations As DestinationLocations

        objNewDestinationLocations = New DestinationLocations()

        Dim objDestinationLocation As DestinationLocation
        For Each objDestinationLocation In Me.InnerList
            objNewDestinationLocations.Add(objDestinationLocation.Clone)
        Next

        Return (objNewDestinationLocations)
    End Function

#End Region

    ''' <summary>
    ''' Clears the target and fills it with clones, so the two collections share no
    ''' DestinationLocation objects afterwards.
    ''' </summary>
    Public Sub CopyTO(ByVal objDestinationLocations As DestinationLocations)
        Dim objDestinationLocation As DestinationLocation
        objDestinationLocations.Clear()

        For Each objDestinationLocation In Me.InnerList
            objDestinationLocations.Add(objDestinationLocation.Clone)
        Next

    End Sub

    ''' <summary>
    ''' RemoveAt comes from CollectionBase and does not call DestinationLocation.Dispose, unlike
    ''' this class's Remove. The removed locations keep their item lists.
    ''' </summary>
    Public Sub Dispose()
        While Me.Count <> 0
            Me.RemoveAt(0)
        End While
    End Sub

End Class

''' <summary>
''' An export location under a destination library, holding the LibraryItems bound for it. Its URL
''' is set at construction and changed only by CopyTo.
''' </summary>
Public Class DestinationLocation : Implements ICloneable

#Region "Variable declaration"
    Private mstrDestinationLocationURL As String
    Private mobjItems As LibraryItems
    Private mintIndex As Integer 'variable declared for Index number.
#End Region

#Region "Property(s)"
    Public ReadOnly Property DestinationLocationURL() As String
        Get
            Return (mstrDestinationLocationURL)
        End Get
    End Property

    Public ReadOnly Property Items() As LibraryItems
        Get
            Return (mobjItems)
        End Get
    End Property

    Public Property Index() As Integer
        Get
            Return (mintIndex)
        End Get
        Set(ByVal Value As Integer)
            mintIndex = Value
        End Set
    End Property
#End Region


#Region "Method(s)"
    Public Sub New(ByVal AStrDestinationLocationURL As String)
        mstrDestinationLocationURL = AStrDestinationLocationURL
        mobjItems = New LibraryItems

    End Sub

    ''' <summary>
    ''' Empties the item list and drops it, so Items returns Nothing afterwards.
    ''' </summary>
    Public Sub Dispose()
        mobjItems.Clear()
        mobjItems = Nothing
    End Sub
#End Region

#Region "ICloneable Members"

    ''' <summary>
    ''' The copy gets its own cloned item list. Its Index is left at 0.
    ''' </summary>
    Public Shadows Function Clone() As Object Implements System.ICloneable.Clone
        Dim objNewDestinationLocation As DestinationLocation

        objNewDestinationLocation = New DestinationLocation(mstrDestinationLocationURL)

        objNewDestinationLocation.mobjItems = Me.mobjItems.Clone()

        Return (objNewDestinationLocation)
    End Function

#End Region

#Region "Copy To"

    ''' <summary>
    ''' Unlike LibrarySetting.CopyTo, this also overwrites the target's URL. The target's old item
    ''' list is cleared first, so anyone still holding that list sees it empty. The target must not
    ''' be disposed, because its list must exist to be cleared.
    ''' </summary>
    Public Sub CopyTo(ByVal objDestinationLocation As DestinationLocation)
        objDestinationLocation.mobjItems.Clear()
        objDestinationLocation.mobjItems = Nothing

        objDestinationLocation.mstrDestinationLocationURL = mstrDestinationLocationURL

        objDestinationLocation.mobjItems = mobjItems.Clone

    End Sub

#End Region

End Class

''' <summary>
''' List of DestinationLibrary entries found by position or by DestinationLibraryURL. Removing one
''' through Remove disposes it.
''' </summary>
Public Class DestinationLibraryCollection : Inherits CollectionBase : Implements ICloneable

#Region "Method(s)"
    Default Public ReadOnly Property Item(ByVal Index As Integer) As DestinationLibrary
        Get
            Return (CType(Me.InnerList(Index), DestinationLibrary))
        End Get
    End Property

    Friend Sub New()
    End Sub

    Public Function Add(ByVal DestinationLibraryURL As String) As DestinationLibrary
        Dim objNewDest As DestinationLibrary

        objNewDest = New DestinationLibrary(DestinationLibraryURL)

        Me.InnerList.Add(objNewDest)

        Return (objNewDest)
    End Function

    Public Function Add(ByVal AnewDestinationLibrary As DestinationLibrary) As DestinationLibrary

        Me.InnerList.Add(AnewDestinationLibrary)

        Return (AnewDestinationLibrary)
    End Function

    ''' <summary>
    ''' Disposing releases the library's locations, column setting and matching columns before the
    ''' entry leaves the list.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        Me.Item(Index).Dispose()
        Me.InnerList.RemoveAt(Index)
    End Sub

#End Region

#Region "ICloneable Members"

    Public Shadows Function Clone() As Object Implements System.ICloneable.Clone
        Dim objNewDestinationLibraryCollection As DestinationLibraryCollection

        objNewDestinationLibraryCollection = New DestinationLibraryCollection()

        Dim objDestinationLibrary As DestinationLibrary
        For Each objDestinationLibrary In Me.InnerList
            objNewDestinationLibraryCollection.Add(objDestinationLibrary.Clone)
        Next

        Return (objNewDestinationLibraryCollection)
    End Function

#End Region

#Region "Copy to"

    ''' <summary>
    ''' CollectionBase.Clear drops the target's old entries without disposing them, then the target
    ''' receives clones of this list's entries.
    ''' </summary>
    Public Sub CopyTO(ByVal objDestinationLibraries As DestinationLibraryCollection)
        Dim objDestinationLibrary As DestinationLibrary

        objDestinationLibraries.Clear()

        For Each objDestinationLibrary In Me.InnerList
            objDestinationLibraries.Add(objDestinationLibrary.Clone)
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Goes through Remove(0), so each entry is disposed as it is taken out. Compare
    ''' DestinationLocations.Dispose, which does not dispose its entries.
    ''' </summary>
    Public Sub Dispose()
        While Me.Count <> 0
            Remove(0)
        End While
    End Sub

#Region "Item and keyBased manipulation Method(s), Search"

    Default Public ReadOnly Property Item(ByVal LibraryURL As String) As DestinationLibrary

        Get

            Dim objDestinationLibrary As DestinationLibrary

            For Each objDestinationLibrary In Me.InnerList
                If objDestinationLibrary.DestinationLibraryURL = LibraryURL Then
                    Return (objDestinationLibrary)
                End If
            Next

            Return (Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The URL must be present. An unknown URL gives Nothing from Item, and the Dispose call needs
    ''' an object.
    ''' </summary>
    Public Sub Remove(ByVal LibraryURL As String)
        Dim objDestinationLibrary As DestinationLibrary

        objDestinationLibrary = Me.Item(LibraryURL)
        objDestinationLibrary.Dispose()
        Me.InnerList.Remove(objDestinationLibrary)
    End Sub

    Public Function IndexOf(ByVal LibraryURL As String) As Integer
        Dim intIndex As Integer = 0
        Dim objDestinationLibrary As DestinationLibrary

        For Each objDestinationLibrary In Me.InnerList
            If objDestinationLibrary.DestinationLibraryURL = LibraryURL Then
                Return (intIndex)
            End If
            intIndex += 1
        Next

        Return (-1)
    End Function

#End Region

End Class

''' <summary>
''' One destination library. It owns its locations, a column-export setting and a matching-column
''' list, plus flags for versioning and exporting all versions.
''' </summary>
Public Class DestinationLibrary : Implements ICloneable

#Region "Variable declaration"
    Private mstrDestinationLibraryURL As String
    ''' <summary>
    ''' Created empty by the constructor and cleared by Dispose. Neither Clone nor CopyTo copies it.
    ''' </summary>
    Private mobjMatchingColumns As Columns
    Private mintIndex As Integer
    Private mblVersioningEnabled As Boolean
    Private mobjColumnsOption As ColumnSetting
    Private mblnExportAllVersions As Boolean
    Private mobjLocations As DestinationLocations
#End Region

#Region "Property(s)"
    Public ReadOnly Property DestinationLibraryURL() As String
        Get
            Return (mstrDestinationLibraryURL)
        End Get
    End Property
    Public ReadOnly Property MatchingColumns() As Columns
        Get
            Return (mobjMatchingColumns)
        End Get
    End Property

    Public Property Index() As Integer
        Get
            Return (mintIndex)
        End Get
        Set(ByVal Value As Integer)
            mintIndex = Value
        End Set
    End Property

    Public Property VersioningEnabled() As Boolean
        Get
            Return (mblVersioningEnabled)
        End Get
        Set(ByVal Value As Boolean)
            mblVersioningEnabled = Value
        End Set
    End Property
#End Region


#Region "Method(s)"
    ''' <summary>
    ''' Every child object is created here, so none of the three is Nothing until Dispose runs.
    ''' </summary>
    Public Sub New(ByVal AStrDestinationLibraryURL As String)
        mstrDestinationLibraryURL = AStrDestinationLibraryURL

        mobjMatchingColumns = New Columns
        mobjLocations = New DestinationLocations
        mobjColumnsOption = New ColumnSetting
        mblnExportAllVersions = False

    End Sub

    ''' <summary>
    ''' Clear drops the locations without disposing them. ColumnSetting.Dispose releases only its
    ''' column list. After this, Locations, ColumnSetting and MatchingColumns return Nothing.
    ''' </summary>
    Public Sub Dispose()
        mobjLocations.Clear()
        mobjLocations = Nothing

        mobjColumnsOption.Dispose()
        mobjColumnsOption = Nothing

        mobjMatchingColumns.Clear()
        mobjMatchingColumns = Nothing

    End Sub
#End Region


#Region "ICloneable Members"

    ''' <summary>
    ''' Copies the locations, the column setting and ExportAllVersions. MatchingColumns,
    ''' VersioningEnabled and Index keep the constructor defaults: an empty list, False and 0.
    ''' </summary>
    Public Shadows Function Clone() As Object Implements System.ICloneable.Clone
        Dim objNewDestinationLibrary As DestinationLibrary

        objNewDestinationLibrary = New DestinationLibrary(mstrDestinationLibraryURL)
        objNewDestinationLibrary.mobjLocations = Me.mobjLocations.Clone()
        objNewDestinationLibrary.mblnExportAllVersions = mblnExportAllVersions
        objNewDestinationLibrary.mobjColumnsOption = mobjColumnsOption.Clone()

        Return (objNewDestinationLibrary)
    End Function

#End Region

    Public ReadOnly Property Locations() As DestinationLocations
        Get
            Return (mobjLocations)
        End Get
    End Property

    Public ReadOnly Property ColumnSetting() As ColumnSetting
        Get
            Return (mobjColumnsOption)
        End Get
    End Property

    Public Property ExportAllVersions() As Boolean
        Get
            Return (mblnExportAllVersions)
        End Get
        Set(ByVal Value As Boolean)
            mblnExportAllVersions = Value
        End Set
    End Property


#Region "CopyTO"

    ''' <summary>
    ''' Also overwrites the target's URL. Its old ColumnSetting is dropped without Dispose. As with
    ''' Clone, MatchingColumns and VersioningEnabled are left as the target had them. The target
    ''' must not be disposed, because its Locations are cleared first.
    ''' </summary>
    Public Sub CopyTo(ByVal objDestinationLibrary As DestinationLibrary)
        objDestinationLibrary.mobjLocations.Clear()
        objDestinationLibrary.mobjLocations = Nothing
        objDestinationLibrary.mobjColumnsOption = Nothing
        objDestinationLibrary.mstrDestinationLibraryURL = mstrDestinationLibraryURL

        objDestinationLibrary.mobjLocations = mobjLocations.Clone
        objDestinationLibrary.mblnExportAllVersions = mblnExportAllVersions
        objDestinationLibrary.mobjColumnsOption = mobjColumnsOption.Clone

    End Sub

#End Region

End Class

''' <summary>
''' Describes which columns go with an exported file and which metadata is synchronized. Two
''' booleans encode none, all or selected columns, and five flags pick the synchronized fields.
''' </summary>
Public Class ColumnSetting : Implements ICloneable


    Public Enum UserNameFailureCaseOption
        DoNotExportFile
        CurrentlyLoggedOnUser
    End Enum

#Region "Variable declaration"
    Private mblnExportColumns As Boolean
    Private mblnExportAllColumns As Boolean
    Private mobjColumnList As Columns
    Private _enableSynchronizeCreatedDate As Boolean
    Private _enableSynchronizeLastModifiedDate As Boolean
    Private _enableSynchronizeCreatedBy As Boolean
    Private _enableSynchronizeLastModifiedBy As Boolean
    Private _enableSynchronizeComments As Boolean
    ''' <summary>
    ''' Starts as DoNotExportFile. Clone and CopyTo carry it across, and only the property setter
    ''' changes it.
    ''' </summary>
    Private _userNameFailureCase As UserNameFailureCaseOption = UserNameFailureCaseOption.DoNotExportFile
#End Region

#Region "Property(s)"

    Public ReadOnly Property CanExportColumns() As Boolean
        Get
            Return (mblnExportColumns)
        End Get
    End Property

    Public ReadOnly Property IsExportAllColumns() As Boolean
        Get
            Return (mblnExportAllColumns)
        End Get
    End Property

    ''' <summary>
    ''' True only in selected-columns mode. Then ColumnList holds the chosen columns, while in the
    ''' other two modes the list is kept but not used by Action or ToString.
    ''' </summary>
    Public ReadOnly Property IsExportSpecificColumns() As Boolean
        Get
            Return (mblnExportColumns And Not mblnExportAllColumns)
        End Get
    End Property

    Public ReadOnly Property ColumnList() As Columns
        Get
            Return (mobjColumnList)
        End Get
    End Property

    ''' <summary>
    ''' Checks the export flag first, so "All" and "Selected" are possible only after one of the
    ''' SetTo methods has turned exporting on.
    ''' </summary>
    Public ReadOnly Property Action() As String
        Get
            If Not mblnExportColumns Then
                Return "None"
            End If

            If mblnExportAllColumns Then
                Return "All"
            Else
                Return "Selected"
            End If
        End Get
    End Property
    Public Property EnableSynchronizeCreatedDate() As Boolean
        Get
            Return _enableSynchronizeCreatedDate
        End Get
        Set(ByVal Value As Boolean)
            _enableSynchronizeCreatedDate = Value
        End Set
    End Property

    Public Property EnableSynchronizeLastModifiedDate() As Boolean
        Get
            Return _enableSynchronizeLastModifiedDate
        End Get
        Set(ByVal Value As Boolean)
            _enableSynchronizeLastModifiedDate = Value
        End Set
    End Property

    Public Property EnableSynchronizeCreatedBy() As Boolean
        Get
            Return _enableSynchronizeCreatedBy
        End Get
        Set(ByVal Value As Boolean)
            _enableSynchronizeCreatedBy = Value
        End Set
    End Property

    Public Property EnableSynchronizeLastModifiedBy() As Boolean
        Get
            Return _enableSynchronizeLastModifiedBy
        End Get
        Set(ByVal Value As Boolean)
            _enableSynchronizeLastModifiedBy = Value
        End Set
    End Property

    Public Property EnableSynchronizeComments() As Boolean
        Get
            Return _enableSynchronizeComments
        End Get
        Set(ByVal Value As Boolean)
            _enableSynchronizeComments = Value
        End Set
    End Property
    Public Property UserNameFailureCase() As UserNameFailureCaseOption
        Get
            Return _userNameFailureCase
        End Get
        Set(ByVal Value As UserNameFailureCaseOption)
            _userNameFailureCase = Value
        End Set
    End Property




#End Region

#Region "Method(s)"

    ''' <summary>
    ''' A new setting exports no columns, has an empty column list and all five synchronize flags
    ''' False.
    ''' </summary>
    Friend Sub New()
        mblnExportColumns = False
        mblnExportAllColumns = False
        mobjColumnList = New Columns

    End Sub

    ''' <summary>
    ''' Only the column list is released. ColumnList returns Nothing afterwards.
    ''' </summary>
    Public Sub Dispose()

        mobjColumnList = Nothing
    End Sub

    Public Sub SetNotToExportColumns()
        mblnExportColumns = False
        mblnExportAllColumns = False
    End Sub

    Public Sub SetToExportAllColumns()
        mblnExportColumns = True
        mblnExportAllColumns = True
    End Sub

    Public Sub SetToExportSepcifiedColumns()
        mblnExportColumns = True
        mblnExportAllColumns = False
    End Sub
    ''' <summary>
    ''' Like FileSetting.ToString, this hides rather than overrides Object.ToString. Two selected
    ''' columns, Title and Owner, with CreatedBy on give "Selected columns: " plus CrLf, then
    ''' "Title, Owner, Created By".
    ''' </summary>
    Public Function ToString() As String
        Dim strTempResult As String = "Selected columns: " & vbCrLf
        Dim objColumn As Column

        If Not mblnExportColumns Then
            Return ("None")
        End If

        If mblnExportAllColumns Then
            ' Replaces the whole "Selected columns:" prefix rather than appending to it.
            strTempResult = "All columns, "
        Else
            For Each objColumn In mobjColumnList
                strTempResult &= objColumn.DisplayName & ", "
            Next
        End If

        ' IIf evaluates both branches and returns Object, and &= turns the result into text. Each
        ' enabled flag appends its label with a trailing ", ".
        strTempResult &= IIf(_enableSynchronizeCreatedDate, "Created Date, ", "")
        strTempResult &= IIf(_enableSynchronizeLastModifiedDate, "Last Modified Date, ", "")
        strTempResult &= IIf(_enableSynchronizeCreatedBy, "Created By, ", "")
        strTempResult &= IIf(_enableSynchronizeLastModifiedBy, "Modified By, ", "")
        strTempResult &= IIf(_enableSynchronizeComments, "Check-in comments, ", "")

        ' Removes the last two characters, normally the trailing ", ". With selected mode, no
        ' columns and no flags, the text is "Selected columns: " plus CrLf (20 characters), so the
        ' CrLf is what gets cut, giving "Selected columns: ".
        strTempResult = Mid(strTempResult, 1, Len(strTempResult) - 2)

        Return (strTempResult)
    End Function
#End Region

#Region "ICloneable Members"

    ''' <summary>
    ''' Copies every field through the fields or their public getters and takes the column list from
    ''' Columns.Clone, so the copy does not hold this object's list reference.
    ''' </summary>
    Public Shadows Function Clone() As Object Implements System.ICloneable.Clone
        Dim AobjNewColumnSetting As ColumnSetting

        AobjNewColumnSetting = New ColumnSetting
        AobjNewColumnSetting.mblnExportColumns = mblnExportColumns
        AobjNewColumnSetting.mblnExportAllColumns = mblnExportAllColumns
        AobjNewColumnSetting._enableSynchronizeCreatedDate = EnableSynchronizeCreatedDate
        AobjNewColumnSetting._enableSynchronizeLastModifiedDate = EnableSynchronizeLastModifiedDate
        AobjNewColumnSetting._enableSynchronizeCreatedBy = EnableSynchronizeCreatedBy
        AobjNewColumnSetting._enableSynchronizeLastModifiedBy = EnableSynchronizeLastModifiedBy
        AobjNewColumnSetting._enableSynchronizeComments = EnableSynchronizeComments
        AobjNewColumnSetting._userNameFailureCase = UserNameFailureCase
        AobjNewColumnSetting.mobjColumnList = mobjColumnList.Clone
        Return (AobjNewColumnSetting)
    End Function

#End Region

#Region "CopyTO"

    ''' <summary>
    ''' Hands the column list to Columns.CopyTo, which writes into the target's existing list,
    ''' instead of replacing the target's list reference as Clone does. The target must not be
    ''' disposed, because its list is needed here.
    ''' </summary>
    Public Sub CopyTo(ByVal AObjColumnSetting As ColumnSetting)
        mobjColumnList.CopyTo(AObjColumnSetting.mobjColumnList)
        AObjColumnSetting.mblnExportColumns = mblnExportColumns
        AObjColumnSetting.mblnExportAllColumns = mblnExportAllColumns
        AObjColumnSetting._enableSynchronizeCreatedDate = EnableSynchronizeCreatedDate
        AObjColumnSetting._enableSynchronizeLastModifiedDate = EnableSynchronizeLastModifiedDate
        AObjColumnSetting._enableSynchronizeCreatedBy = EnableSynchronizeCreatedBy
        AObjColumnSetting._enableSynchronizeLastModifiedBy = EnableSynchronizeLastModifiedBy
        AObjColumnSetting._enableSynchronizeComments = EnableSynchronizeComments
        AObjColumnSetting._userNameFailureCase = UserNameFailureCase

    End Sub

#End Region

End Class
