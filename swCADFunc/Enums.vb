''' <summary>
''' How a board lies in the CAD model, as stored in the CW_Orientation property and in the
''' options: the plane the board outline is read in, and whether the view looks from the far
''' side (mirrored, 4 to 6). The other spellings name the same values by the CAD plane (Front
''' is the XY plane, Top the XZ plane, Right the YZ plane).
''' </summary>
Public Enum LineSegmentOrientation As Byte
    DXY = 1
    DXnegZ = 2
    DYnegZ = 3
    NDX = 4
    NDXnegZ = 5
    NDYnegZ = 6
    Front = DXY
    Top = DXnegZ
    Right = DYnegZ
    ZX_top_Yaxis = DXY
    XZ_Front_Zaxis = DXnegZ
    ftTop = DXnegZ
    ftRight = DYnegZ
    fbTop = NDXnegZ
    fbRight = NDYnegZ
End Enum

''' <summary>
''' The image number sent with a feedback message: 0 for a plain message, 7 for one that is
''' still shown when only the important messages are.
''' </summary>
Public Enum MessageType As Integer
    INFO = 0
    DEBG = INFO
    MSG_INFORMATION = INFO
    DoNothing = INFO
    WARN = 7
    ERRR = WARN
    ShowLogEntry = WARN
End Enum

''' <summary>
''' The form of the component attribute definition registered in the host: none yet, the old
''' one with three parameters, or the one with the identifier as a fourth.
''' </summary>
Public Enum AttributeTypes As Integer
    Attr_None = 0
    Attr_3Param = 3
    Attr_4Param = 4
End Enum
