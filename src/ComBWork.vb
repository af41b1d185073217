''' <summary>
''' Members take implicit values 0 to 6 in declaration order, so reordering them changes those
''' values.
''' </summary>
Friend Enum Bend
    sleep
    shutdown
    reboot
    logoff
    non    'Dlg_logoffで再選択の場合に使う
    AppEnd
    Vup
End Enum

Friend Enum WCStat
    non
    Pre
    chk
    Cr
    cpy
    Mv
    Rn
    del
    Err
    War
    info
    ' Suc and Flt share existing values: O_bgi draws one of its 11 frames (0-10) by CInt(WCStat).
    Suc = info
    Flt = War
End Enum

Friend Enum BWStat
    Non
    Suc
    Can
    Err
End Enum

Friend Enum BWPhase
    ABoot
    DD
    Auto
    Full
    Ma
    DV
    DE
    Mi_pre
    Mi_nx
End Enum

Friend Enum BFStat
    Actv
    Non
    UnMach_Usr
    UnMach_Root
End Enum
