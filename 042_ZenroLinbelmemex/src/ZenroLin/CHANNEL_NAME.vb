Namespace Global.ZenroLin
''' <summary>
''' The Emax channels and values the save code writes, by name. Each value is the
''' belmemex_mloc_type_id of its rows, the same id as the BelmemexTypes.ConstantValues.DataElementNum
''' member ActiveTestData reads the value back with.
''' </summary>
Public Enum CHANNEL_NAME
    INR_DATA_SAMPLE_FREQUENCY = 58
    DL_SAMPLE_COUNT = 45
    INR_CARR_DETECTION_FREQ = 10
    SELECTED_CHANNEL = 11
    INR_SCALE_FACTOR_A = 94
    INR_SCALE_FACTOR_B = 162
    INR_SCALE_FACTOR_C = 163
    PROBE_SELECTOR = 91
    CURRENT_TRANSFORMER_RATIO = 93
    PHASE_A_VOLTS = 97
    EU_SCALE_FACTOR_A = 102
    EU_SCALE_FACTOR_B = 164
    EU_SCALE_FACTOR_C = 165
    INR_PHASE_CONFIG = 98
    INR_PHASE_ANGLE = 99
    INR_MISSING_CURRENTS = 100
    INR_SP_RAW_DATA = 23
    ' Arbitrary ids, shared with the DataElementNum member that reads the value back (no writer gives the id).
    CAPTURE_LENGTH = 302
    TEST_TYPE = 303
    INR_STARTAMP = 304
    INR_DURATION = 305
    INR_START_TIME = 306
    IC_P1_CH1_Peak_Cur = 307
    IC_P1_CH4_Peak_Cur = 308
    IC_P1_CH6_Peak_Cur = 309
    IC_P1_CH7_Peak_Cur = 310
    IC_P1_CH9_Peak_Cur = 311
    IC_P1_CH10_Peak_Cur = 312
    PHASE_A_CURR = 313
    VOLTS = 314
    RPM = 315
    PHASE_SENSOR = 316
    PHASE_GATE = 317
    PHASE_REFERENCE = 318
    VCUR0 = 319
    VCUR1 = 321
    VCPK0 = 322
    VCUR3 = 323
    VCPK1 = 324
    ' Arbitrary id: written only, no reader.
    IND_OFFSET = 422
End Enum
End Namespace
