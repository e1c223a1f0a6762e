''' <summary>
''' The numbers are grouped in bands: 100 to 113 for OU_, 150 for SU_, 200 to 225 for IU_ and
''' LDIF_, and 300 to 332 for the rest. Every member has an explicit number, so a new member
''' needs an unused number in its band.
''' </summary>
Public Enum CommentStatusKeys
    Normal = 0

    OU_DrawingNo = 100
    OU_Comment = 101
    OU_ModelNumber = 102
    OU_CoolCapacity = 103
    OU_HeatCapacity = 104
    OU_Kw = 105
    OU_RequiredCooling = 106
    OU_RequiredHeating = 107
    OU_RequiredKw = 108
    OU_CorrectedCooling = 109
    OU_CorrectedHeating = 110
    OU_CorrectedKw = 111
    OU_CoolingOnly = 112
    OU_SetNumber = 113

    SU_ModelNumber = 150

    IU_DrawingNo = 200
    IU_Comment = 201
    IU_RoomName = 202
    IU_ModelNumber = 203
    IU_CoolCapacity = 204
    IU_HeatCapacity = 205
    IU_Kw = 206
    IU_RequiredCooling = 207
    IU_RequiredHeating = 208
    IU_RequiredKw = 209
    IU_CapabilityCooling = 210
    IU_CapabilityHeating = 211
    IU_CapabilityKw = 212
    IU_CorrectedCooling = 213
    IU_CorrectedHeating = 214
    IU_CorrectedKw = 215
    IU_CoolingOnly = 216
    IU_SensCapacity = 217
    IU_RequiredSensible = 218
    IU_CapabilitySensible = 219
    IU_CorrectedSensible = 220
    IU_PressureLost = 221
    IU_DuctSensible = 222
    LDIF_ModelNumber = 223
    LDIF_RoomName = 224
    LDIF_AnnouncementMode = 225

    TS_Name = 300
    JointsNumber = 301
    CC_ModelNumber = 302
    TotalHeatExchangeUnitNumber = 303
    VN_RoomName = 304
    ERVKitUnitNumber = 305
    EK_RoomName = 306
    IU_RoomNameWiring = 307
    AutoPipeSize = 308
    ManualHeaderJointName = 309
    ManualBranchName = 310
    ManualSelectorName = 311
    UnRefOfTagRemoved = 312
    ATWModeFreeNumberOfAttach = 313
    Draft = 314
    Corrected = 315
    RearrangedUnitOnPipe = 316
    CheckComment = 317
    RefrigeratingPiping = 318
    ElementDiagram = 319
    RevisionHistoryComment = 320
    SerialNoComment = 321
    OutdoorUnit = 322
    IndoorUnit = 323
    NoteTextComment = 324
    Locked = 325
    Input = 326
    DefaultDefined = 327
    DrawingNumber = 328
    Notice = 329
    UserDefined = 330
    FromVisioExchange = 331
    EditingMemoDefined = 332
    TubeDescription = 333 ' not set by this program's data
End Enum
