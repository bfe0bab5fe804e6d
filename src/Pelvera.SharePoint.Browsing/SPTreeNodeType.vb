''' <summary>
''' Node kinds as single-bit flags, so types can be combined and tested with And.
''' </summary>
Public Enum SPTreeNodeType
    None = 0
    Search = 1
    Root = 2
    VirtualServer = 4
    PortalSite = 8
    Area = 16
    Site = 32
    Web = 64
    Library = 128
    Folder = 256
    File = 512
End Enum
