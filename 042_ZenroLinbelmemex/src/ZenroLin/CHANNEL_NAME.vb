Namespace Global.ZenroLin
''' <summary>
''' The Emax channels and values the save code writes, by name. Each value is the
''' belmemex_mloc_type_id of its rows; those that ActiveTestData reads are the same ids as
''' BelmemexTypes.ConstantValues.DataElementNum, the ones from 401 on are written only.
''' </summary>
Public Enum CHANNEL_NAME
    INR_DATA_SAMPLE_FREQUENCY = 58
    DL_SAMPLE_COUNT = 45
    INR_CARR_DETECTION_FREQ = 10
    SELECTED_CHANNEL = 301
    INR_SCALE_FACTOR_A = 94
    INR_SCALE_FACTOR_B = 162
    INR_SCALE_FACTOR_C = 163
    PROBE_SELECTOR = 91
    CURRENT_TRANSFORMER_RATIO = 93
    INR_STARTAMP = 304
    INR_DURATION = 305
    INR_START_TIME = 306
    PHASE_A_VOLTS = 401
    EU_SCALE_FACTOR_A = 402
    EU_SCALE_FACTOR_B = 403
    EU_SCALE_FACTOR_C = 404
    IC_P1_CH1_Peak_Cur = 405
    IC_P1_CH7_Peak_Cur = 406
    IC_P1_CH10_Peak_Cur = 407
    IC_P1_CH4_Peak_Cur = 408
    IC_P1_CH6_Peak_Cur = 409
    IC_P1_CH9_Peak_Cur = 410
    PHASE_A_CURR = 411
    VOLTS = 412
    RPM = 413
    PHASE_SENSOR = 414
    PHASE_GATE = 415
    PHASE_REFERENCE = 416
    VCUR0 = 417
    VCUR1 = 418
    VCPK0 = 419
    VCUR3 = 420
    VCPK1 = 421
    IND_OFFSET = 422
    CAPTURE_LENGTH = 423
    TEST_TYPE = 424
    INR_PHASE_CONFIG = 425
    INR_PHASE_ANGLE = 426
    INR_MISSING_CURRENTS = 427
    INR_SP_RAW_DATA = 428
End Enum
End Namespace
