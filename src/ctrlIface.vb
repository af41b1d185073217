''' <summary>
''' Integer enumerations used elsewhere in the program; apart from FsysType, each one numbers its
''' members from zero upward in declared order.
''' </summary>
Public Enum Faction
    All
    MV
    Del
    Mdf
    CR
    RN
    DD
    MCpy
    MMov
    MRen
    GB
    AX
End Enum

Public Enum EQLFlag
    FLAT
    UPtoF
    SRtoF
    DntoF
End Enum

Public Enum BWKinds
    Manual
    Sbn
    DD
    Auto
    MI
    DV
    Full
    Cnf
    Boot
End Enum

Public Enum WendMode
    qry
    bup
    log
End Enum

Public Enum IcnMv
    Dance
    Color
    Custum
End Enum

Public Enum FdateType
    FLAT
    UP
    ROUND '四捨五入
    DOWN
End Enum

Public Enum DCMenu
    Back
    BSleep
    BShutdwn
    BReboot
    BLogoff
    MOFF
    MBackup
    BExp
    ELOG
    DLFr
    AB
    INFO
    CONF
    HELP
    FIN
    SK
End Enum

Public Enum FsysType
    NTFS
    FAT
    ''' <summary>
    ''' The negative values keep unknown and fail apart from NTFS at 0 and FAT at 1.
    ''' </summary>
    unknown = -1
    fail = -2
End Enum
