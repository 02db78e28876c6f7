Namespace VisUserInterfaceForm
''' <summary>
''' Input modes and the names shared by CInputTextBox, CinputCheckCommon and UCBottom.
''' </summary>
Public Class CInputType

    ''' <summary>
    ''' KeyPress takes Hangul in every mode declared at or after KoreanNumber, so the three Korean
    ''' modes stay last.
    ''' </summary>
    Public Enum InputMode
        Free
        EnglishOnly
        NumberOnly
        EnglishNumber
        Phone
        SerialNumber
        LongDate
        ShortDate
        Email
        NSerialNumber
        KoreanNumber
        KoreanEnglish
        KoreanOnly
    End Enum

    Public Enum CheckFirstCharMode
        Free
        EngNum
        Eng
        Num
        HANEngNum
        HANEng
        HANNum
        HAN
    End Enum

    Public Enum SerialType
        ALLSerial
        BIZ_REG_NuM
        LAW_REG_NuM
        MAN_REG_NuM
        FRG_REG_NuM
        MAN_BIZ_REG_NuM
    End Enum

    ''' <summary>
    ''' Keys of one error entry and of the UCBottom list columns.
    ''' </summary>
    Public Enum Error_list_Item
        META_NAME
        ERROR_TEXT
        CONTROL_NAME
        KORNAME
        ESSENTIAL
    End Enum

    Public Enum CheckItemAttrName
        MODE
        MAX_LENGTH
        REQUIRED
    End Enum

    Public Enum InputModeAttrName
        CURRENCY
        NUMBER
        TEXT
        [DATE]
        MEMO
        EMAIL
    End Enum

End Class
End Namespace
