''' <summary>
''' How EDMD messages reach the other side: through the shared folder and the message table, or by e-mail.
''' Stored in clsOptions.EDMDCommunication (the same numbers as eEMDMDTransfer).
''' </summary>
Public Enum ECommunicationType
    eDatabase = 0
    eEmailBased = 1
End Enum

''' <summary>
''' Direction of an EDMD message. The main window also uses the numbers as its feedback window kind
''' (the inbox list is window 1, the sent list window 2) and hands Send to UpdateMessage as "read".
''' </summary>
Public Enum enumEDMDMessageType
    Receive = 1
    Send = 2
End Enum

''' <summary>
''' Whether a message has been acknowledged (synchronised with the board). Send marks a sent message as
''' synchronised.
''' </summary>
Public Enum enumEDMDMessageAcknowledge
    None = 0
    Send = 1
End Enum
