''' <summary>
''' Result codes a metadata tracker receives about a column, next to the codes -511 to -513 of
''' the metadata column list.
''' </summary>
Public Enum MetadataColumnResultCode
    ''' <summary>The value of a column could not be read from the source item.</summary>
    MetadataFetchError = -514
End Enum
