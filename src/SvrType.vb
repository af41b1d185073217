''' <summary>
''' Server kinds: Windows is 0, samba 1, and unknown the negative -1.
''' </summary>
Public Enum SvrType
    Windows
    unknown = -1
    samba = 1
End Enum
