''' <summary>
''' Three print modes numbered from one, so zero matches no member.
''' </summary>
Public Enum WINPRINTMODE
    ORIGINAL = 1
    COPY = 2
    PREVIEW = 3
End Enum
