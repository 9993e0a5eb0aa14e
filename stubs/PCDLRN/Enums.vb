' Stand-in for the measuring host's automation API (PCDLRN): the enumerations the program names.
' Only the members the program and the stand-in use. The values are the stand-in's own, except where the program
' compares a command type with a number (60 for the active tip, 12348 to 12355 for the hyper reports).
Namespace PCDLRN

    Public Enum OBTYPE
        ASSIGNMENT = 195
        CONST_OFF_POINT = 572
        END_ALIGN = 2
        END_MEASURED_FEATURE = 3
        EW_GROUP_START = 4
        GET_PROBE_DATA = 5
        GOTO_COMMAND = 6
        HYPER_CUSTOM = 12352
        HYPER_FORM = 12350
        HYPER_LEGACY = 12348
        HYPER_REPORT = 12355
        INHERITED_COMMENT = 7
        ITER_ALIGN = 8
        LABEL_CMD = 9
        MAN_DCC_MODE = 10
        RECALL_ALIGN = 11
        SET_ACTIVE_TIP = 60
        SET_COMMENT = 12
        START_ALIGN = 1
        THICKNESS_GAGE = 13
        TIP_DEFINITION = 14
        TRANS_ALIGN = 15
    End Enum

    Public Enum ENUM_FIELD_TYPES
        ALIGN_LIST = 1
        AXIS
        COMMENT_FIELD
        COMMENT_TYPE
        COORD_TYPE
        DEST_EXPR
        F_OFFSET
        FILE_NAME
        ID
        INTERNAL_EXTERNAL
        LABEL_ID
        MEAS_X
        MEAS_Y
        MEAS_Z
        MEASURE_ALL_FEATURES
        MODE_TYPE
        N_HITS
        OUTPUT_TYPE
        REF_ID
        SHOW_DETAILS
        SRC_EXPR
        THEO_I
        THEO_J
        THEO_K
        THEO_X
        THEO_Y
        THEO_Z
        USER_DEFINED_THEOS
    End Enum

    Public Enum ENUM_BUTTON_TYPE
        BUTTON_TYPE_OK = 1
        BUTTON_TYPE_CANCEL = 2
        BUTTON_TYPE_ABORT = 3
        BUTTON_TYPE_YES = 6
        BUTTON_TYPE_NO = 7
    End Enum

    Public Enum ENUM_PRESS_BUTTON_RESULTS
        PRESS_BUTTON_SUCCESS = 0
        PRESS_BUTTON_NOT_FOUND = 1
    End Enum

    Public Enum UNITTYPE
        MM = 0
        INCH = 1
    End Enum

    Public Enum BringToZPositionMode
        TopMost = 0
    End Enum

End Namespace
