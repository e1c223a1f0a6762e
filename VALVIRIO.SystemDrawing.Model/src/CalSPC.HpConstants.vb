' Holds, as private Decimal constants of CalSPC, the coefficient tables for the "HP FOOT" region,
' with one heating and one cooling group per capacity size and per mini series. The file has no
' methods, so whatever arithmetic reads these values lives in other parts of the partial class,
' which can all see these private members. The D suffix makes each literal a Decimal, so every
' value is stored exactly as written in base 10, with no binary rounding. Because they are Const,
' the values are fixed when compiled and cannot be changed at run time. Option Strict Off and
' Option Explicit On apply only to this file.
Option Strict Off
Option Explicit On
Imports VALVIRIO.Common.Service
Imports System.Math
Imports VALVIRIO.SystemDrawing.Model.FreonRef
Imports VALVIRIO.SystemDrawing.Model.FreonRef.ResultDetails
Imports VALVIRIO.Common.Model

Partial Public Class CalSPC

#Region "HP FOOT"
    ''' <summary>
    ''' The heating groups run from 8HP to 22HP in steps of 2, and each size has exactly four
    ''' members: A2, A, B and C. Code that picks a size by its HP number has to reach one of these
    ''' eight sizes, because no constant exists for odd or intermediate sizes.
    ''' </summary>
    Private Const _heating8HP_A2 As Decimal = 0.98901D
    Private Const _heating8HP_A As Decimal = -0.86186D
    Private Const _heating8HP_B As Decimal = 0.86039D
    Private Const _heating8HP_C As Decimal = 0.01246D
    Private Const _heating10HP_A2 As Decimal = 1.28479D
    Private Const _heating10HP_A As Decimal = -1.49062D
    Private Const _heating10HP_B As Decimal = 1.27685D
    Private Const _heating10HP_C As Decimal = -0.07102D
    ''' <summary>
    ''' A2 for 12HP heating is exactly zero, while every other heating size has a positive A2. The
    ''' 12HP row is the only heating row whose A is positive rather than negative.
    ''' </summary>
    Private Const _heating12HP_A2 As Decimal = 0D
    Private Const _heating12HP_A As Decimal = 0.69669D
    Private Const _heating12HP_B As Decimal = 0.23775D
    Private Const _heating12HP_C As Decimal = 0.06576D
    Private Const _heating14HP_A2 As Decimal = 0.93765D
    Private Const _heating14HP_A As Decimal = -0.72696D
    Private Const _heating14HP_B As Decimal = 0.75385D
    Private Const _heating14HP_C As Decimal = 0.03546D
    ''' <summary>
    ''' The 16HP heating row, like 12HP, has a positive A. The other heating rows shown have a
    ''' negative A.
    ''' </summary>
    Private Const _heating16HP_A2 As Decimal = 0.48129D
    Private Const _heating16HP_A As Decimal = 0.05223D
    Private Const _heating16HP_B As Decimal = 0.38172D
    Private Const _heating16HP_C As Decimal = 0.08476D
    Private Const _heating18HP_A2 As Decimal = 0.60711D
    Private Const _heating18HP_A As Decimal = -0.40946D
    Private Const _heating18HP_B As Decimal = 0.81809D
    Private Const _heating18HP_C As Decimal = -0.01575D
    Private Const _heating20HP_A2 As Decimal = 0.6459D
    Private Const _heating20HP_A As Decimal = -0.54358D
    Private Const _heating20HP_B As Decimal = 0.95081D
    Private Const _heating20HP_C As Decimal = -0.05312D
    Private Const _heating22HP_A2 As Decimal = 0.81379D
    Private Const _heating22HP_A As Decimal = -0.84682D
    Private Const _heating22HP_B As Decimal = 1.10768D
    Private Const _heating22HP_C As Decimal = -0.07465D

    ''' <summary>
    ''' The cooling groups use the same eight sizes and the same A2, A, B, C layout as heating. The
    ''' values differ for every size, so a heating row and a cooling row of equal size cannot be
    ''' swapped.
    ''' </summary>
    Private Const _cooling8HP_A2 As Decimal = 0.40817D
    Private Const _cooling8HP_A As Decimal = 0.32939D
    Private Const _cooling8HP_B As Decimal = 0.15866D
    Private Const _cooling8HP_C As Decimal = 0.10378D
    ''' <summary>
    ''' 10HP is the only cooling size with a negative A2 (-0.0441) and a negative B (-0.30651). Its
    ''' A (1.19838) is the largest A in either table.
    ''' </summary>
    Private Const _cooling10HP_A2 As Decimal = -0.0441D
    Private Const _cooling10HP_A As Decimal = 1.19838D
    Private Const _cooling10HP_B As Decimal = -0.30651D
    Private Const _cooling10HP_C As Decimal = 0.15223D
    Private Const _cooling12HP_A2 As Decimal = 0.6446D
    Private Const _cooling12HP_A As Decimal = -0.14417D
    Private Const _cooling12HP_B As Decimal = 0.51673D
    Private Const _cooling12HP_C As Decimal = -0.01717D
    Private Const _cooling14HP_A2 As Decimal = 1.11614D
    Private Const _cooling14HP_A As Decimal = -0.95684D
    Private Const _cooling14HP_B As Decimal = 0.91127D
    Private Const _cooling14HP_C As Decimal = -0.07057D
    Private Const _cooling16HP_A2 As Decimal = 0.73714D
    Private Const _cooling16HP_A As Decimal = -0.29997D
    Private Const _cooling16HP_B As Decimal = 0.60191D
    Private Const _cooling16HP_C As Decimal = -0.03909D
    Private Const _cooling18HP_A2 As Decimal = 0.77595D
    Private Const _cooling18HP_A As Decimal = -0.52899D
    Private Const _cooling18HP_B As Decimal = 0.8073D
    Private Const _cooling18HP_C As Decimal = -0.05427D
    Private Const _cooling20HP_A2 As Decimal = 0.75476D
    Private Const _cooling20HP_A As Decimal = -0.44174D
    Private Const _cooling20HP_B As Decimal = 0.73962D
    Private Const _cooling20HP_C As Decimal = -0.05264D
    ''' <summary>
    ''' The 22HP cooling row has a positive A (0.04439), as do 8HP and 10HP. The sizes between them
    ''' all have a negative A.
    ''' </summary>
    Private Const _cooling22HP_A2 As Decimal = 0.64437D
    Private Const _cooling22HP_A As Decimal = 0.04439D
    Private Const _cooling22HP_B As Decimal = 0.30939D
    Private Const _cooling22HP_C As Decimal = 0.00184D

    ' MINI HS-8E
    Private Const _miniHS8E_Heating_6HP_1_A As Decimal = -0.0386D
    Private Const _miniHS8E_Heating_6HP_1_B As Decimal = 0.0285D
    Private Const _miniHS8E_Heating_6HP_1_C As Decimal = -0.0755D
    Private Const _miniHS8E_Heating_6HP_1_D As Decimal = 0.0118D
    ''' <summary>
    ''' For 6HP heating, the first set pairs four plain letters, A to D, with four letters ending in
    ''' 2, A2 to D2. The second set below has the same eight-member shape.
    ''' </summary>
    Private Const _miniHS8E_Heating_6HP_1_A2 As Decimal = 2.2033D
    Private Const _miniHS8E_Heating_6HP_1_B2 As Decimal = -1.2172D
    Private Const _miniHS8E_Heating_6HP_1_C2 As Decimal = 4.2159D
    Private Const _miniHS8E_Heating_6HP_1_D2 As Decimal = -0.4883D

    ''' <summary>
    ''' The second 6HP heating set has smaller plain-letter values, all under 0.04 in magnitude,
    ''' than its 2-suffixed values, which range up to 3.4554.
    ''' </summary>
    Private Const _miniHS8E_Heating_6HP_2_A As Decimal = 0.0164D
    Private Const _miniHS8E_Heating_6HP_2_B As Decimal = -0.0148D
    Private Const _miniHS8E_Heating_6HP_2_C As Decimal = 0.0385D
    Private Const _miniHS8E_Heating_6HP_2_D As Decimal = -0.0063D
    Private Const _miniHS8E_Heating_6HP_2_A2 As Decimal = 1.7831D
    Private Const _miniHS8E_Heating_6HP_2_B2 As Decimal = -0.7944D
    Private Const _miniHS8E_Heating_6HP_2_C2 As Decimal = 3.4554D
    Private Const _miniHS8E_Heating_6HP_2_D2 As Decimal = -0.374D

    ''' <summary>
    ''' This lone scalar is named E and stands outside both numbered sets. The matching heating
    ''' scalars are 4.27 for 6HP, 3.72 for 5HP and 2.57 for 4HP, so they fall as the HP size falls.
    ''' </summary>
    Private Const _miniHS8E_Heating_6HP_E As Decimal = 4.27D

    ''' <summary>
    ''' The first 5HP heating set is uneven: it has seven plain letters, A through G, but only four
    ''' 2-suffixed letters, A2 through D2. Any code that mirrors the plain letters with 2-suffixed
    ''' ones will not compile past D2, because E2, F2 and G2 are not declared here.
    ''' </summary>
    Private Const _miniHS8E_Heating_5HP_1_A As Decimal = -9.4444D
    Private Const _miniHS8E_Heating_5HP_1_B As Decimal = 33.897D
    Private Const _miniHS8E_Heating_5HP_1_C As Decimal = -49.132D
    Private Const _miniHS8E_Heating_5HP_1_D As Decimal = 36.743D
    Private Const _miniHS8E_Heating_5HP_1_E As Decimal = -14.948D
    Private Const _miniHS8E_Heating_5HP_1_F As Decimal = 3.0725D
    Private Const _miniHS8E_Heating_5HP_1_G As Decimal = -0.2542D
    Private Const _miniHS8E_Heating_5HP_1_A2 As Decimal = 1.7832D
    Private Const _miniHS8E_Heating_5HP_1_B2 As Decimal = -1.0518D
    Private Const _miniHS8E_Heating_5HP_1_C2 As Decimal = 3.8412D
    Private Const _miniHS8E_Heating_5HP_1_D2 As Decimal = -0.4568D

    ''' <summary>
    ''' The second 5HP heating set returns to the four-plus-four shape, A to D and A2 to D2, used by
    ''' the 6HP sets.
    ''' </summary>
    Private Const _miniHS8E_Heating_5HP_2_A As Decimal = 0.0247D
    Private Const _miniHS8E_Heating_5HP_2_B As Decimal = -0.0342D
    Private Const _miniHS8E_Heating_5HP_2_C As Decimal = 0.0469D
    Private Const _miniHS8E_Heating_5HP_2_D As Decimal = -0.0078D
    Private Const _miniHS8E_Heating_5HP_2_A2 As Decimal = 1.0902D
    Private Const _miniHS8E_Heating_5HP_2_B2 As Decimal = -0.031D
    Private Const _miniHS8E_Heating_5HP_2_C2 As Decimal = 2.7792D
    Private Const _miniHS8E_Heating_5HP_2_D2 As Decimal = -0.2923D

    ''' <summary>
    ''' The 5HP heating scalar is named H, while the 6HP and 4HP heating scalars are named E. A
    ''' reference built from a shared suffix will not resolve for every size.
    ''' </summary>
    Private Const _miniHS8E_Heating_5HP_H As Decimal = 3.72D

    ''' <summary>
    ''' Both 4HP heating sets have the four-plus-four shape, so among the mini HS-8E heating groups
    ''' only 5HP set 1 departs from it.
    ''' </summary>
    Private Const _miniHS8E_Heating_4HP_1_A As Decimal = 0.027D
    Private Const _miniHS8E_Heating_4HP_1_B As Decimal = -0.078D
    Private Const _miniHS8E_Heating_4HP_1_C As Decimal = 0.0148D
    Private Const _miniHS8E_Heating_4HP_1_D As Decimal = -0.0044D
    Private Const _miniHS8E_Heating_4HP_1_A2 As Decimal = 0.7601D
    Private Const _miniHS8E_Heating_4HP_1_B2 As Decimal = 0.0682D
    Private Const _miniHS8E_Heating_4HP_1_C2 As Decimal = 2.1548D
    Private Const _miniHS8E_Heating_4HP_1_D2 As Decimal = 0.1719D

    Private Const _miniHS8E_Heating_4HP_2_A As Decimal = 0.0212D
    Private Const _miniHS8E_Heating_4HP_2_B As Decimal = -0.0324D
    Private Const _miniHS8E_Heating_4HP_2_C As Decimal = 0.0375D
    Private Const _miniHS8E_Heating_4HP_2_D As Decimal = -0.0058D
    Private Const _miniHS8E_Heating_4HP_2_A2 As Decimal = 0.7434D
    Private Const _miniHS8E_Heating_4HP_2_B2 As Decimal = -0.161D
    Private Const _miniHS8E_Heating_4HP_2_C2 As Decimal = 2.0425D
    Private Const _miniHS8E_Heating_4HP_2_D2 As Decimal = -0.177D

    Private Const _miniHS8E_Heating_4HP_E As Decimal = 2.57D

    ''' <summary>
    ''' The 6HP cooling groups have three numbered sets rather than two. Set 1 is complete from A to
    ''' G and from A2 to G2, and its 2-suffixed values run into the thousands (up to 5475.2 in
    ''' magnitude) with signs alternating letter by letter.
    ''' </summary>
    Private Const _miniHS8E_Cooling_6HP_1_A As Decimal = 25.556D
    Private Const _miniHS8E_Cooling_6HP_1_B As Decimal = -97.2319D
    Private Const _miniHS8E_Cooling_6HP_1_C As Decimal = 149.56D
    Private Const _miniHS8E_Cooling_6HP_1_D As Decimal = -118.84D
    Private Const _miniHS8E_Cooling_6HP_1_E As Decimal = 51.226D
    Private Const _miniHS8E_Cooling_6HP_1_F As Decimal = -11.243D
    Private Const _miniHS8E_Cooling_6HP_1_G As Decimal = 0.9999D
    Private Const _miniHS8E_Cooling_6HP_1_A2 As Decimal = -926.6D
    Private Const _miniHS8E_Cooling_6HP_1_B2 As Decimal = 3543.8D
    Private Const _miniHS8E_Cooling_6HP_1_C2 As Decimal = -5475.2D
    Private Const _miniHS8E_Cooling_6HP_1_D2 As Decimal = 4371D
    Private Const _miniHS8E_Cooling_6HP_1_E2 As Decimal = -1891.2D
    Private Const _miniHS8E_Cooling_6HP_1_F2 As Decimal = 418.69D
    Private Const _miniHS8E_Cooling_6HP_1_G2 As Decimal = -37.182D

    ''' <summary>
    ''' 6HP cooling set 2 has plain letters only up to F but 2-suffixed letters up to G2. G2
    ''' (-0.1679) therefore has no plain G beside it.
    ''' </summary>
    Private Const _miniHS8E_Cooling_6HP_2_A As Decimal = -2.4808D
    Private Const _miniHS8E_Cooling_6HP_2_B As Decimal = 8.5985D
    Private Const _miniHS8E_Cooling_6HP_2_C As Decimal = -11.153D
    Private Const _miniHS8E_Cooling_6HP_2_D As Decimal = 6.818D
    Private Const _miniHS8E_Cooling_6HP_2_E As Decimal = -1.8596D
    Private Const _miniHS8E_Cooling_6HP_2_F As Decimal = 0.2016D
    Private Const _miniHS8E_Cooling_6HP_2_A2 As Decimal = 224.51D
    Private Const _miniHS8E_Cooling_6HP_2_B2 As Decimal = -737.1D
    Private Const _miniHS8E_Cooling_6HP_2_C2 As Decimal = 915.53D
    Private Const _miniHS8E_Cooling_6HP_2_D2 As Decimal = -529.54D
    Private Const _miniHS8E_Cooling_6HP_2_E2 As Decimal = 140.05D
    Private Const _miniHS8E_Cooling_6HP_2_F2 As Decimal = -13.509D
    Private Const _miniHS8E_Cooling_6HP_2_G2 As Decimal = -0.1679D

    ''' <summary>
    ''' 6HP cooling set 3 has six members on each side, A to F and A2 to F2, with no G or G2.
    ''' </summary>
    Private Const _miniHS8E_Cooling_6HP_3_A As Decimal = -1.375D
    Private Const _miniHS8E_Cooling_6HP_3_B As Decimal = 4.1629D
    Private Const _miniHS8E_Cooling_6HP_3_C As Decimal = -4.7805D
    Private Const _miniHS8E_Cooling_6HP_3_D As Decimal = 2.6384D
    Private Const _miniHS8E_Cooling_6HP_3_E As Decimal = -0.6921D
    Private Const _miniHS8E_Cooling_6HP_3_F As Decimal = 0.0714D
    Private Const _miniHS8E_Cooling_6HP_3_A2 As Decimal = 93.532D
    Private Const _miniHS8E_Cooling_6HP_3_B2 As Decimal = -302.32D
    Private Const _miniHS8E_Cooling_6HP_3_C2 As Decimal = 374.78D
    Private Const _miniHS8E_Cooling_6HP_3_D2 As Decimal = -218.76D
    Private Const _miniHS8E_Cooling_6HP_3_E2 As Decimal = 61.236D
    Private Const _miniHS8E_Cooling_6HP_3_F2 As Decimal = -6.2672D

    ''' <summary>
    ''' All mini HS-8E cooling scalars are named H: 4.25 for 6HP, 3.47 for 5HP and 2.82 for 4HP.
    ''' Each sits just below the heating scalar of the same size, except 4HP, where cooling (2.82)
    ''' is above heating (2.57).
    ''' </summary>
    Private Const _miniHS8E_Cooling_6HP_H As Decimal = 4.25D

    ''' <summary>
    ''' 5HP cooling set 1 is the shortest cooling set, with five letters on each side, A to E and A2
    ''' to E2.
    ''' </summary>
    Private Const _miniHS8E_Cooling_5HP_1_A As Decimal = -0.1733D
    Private Const _miniHS8E_Cooling_5HP_1_B As Decimal = 0.1271D
    Private Const _miniHS8E_Cooling_5HP_1_C As Decimal = 0.1361D
    Private Const _miniHS8E_Cooling_5HP_1_D As Decimal = -0.0716D
    Private Const _miniHS8E_Cooling_5HP_1_E As Decimal = 0.0244D
    Private Const _miniHS8E_Cooling_5HP_1_A2 As Decimal = 10.296D
    Private Const _miniHS8E_Cooling_5HP_1_B2 As Decimal = -11.79D
    Private Const _miniHS8E_Cooling_5HP_1_C2 As Decimal = 2.2559D
    Private Const _miniHS8E_Cooling_5HP_1_D2 As Decimal = 1.7861D
    Private Const _miniHS8E_Cooling_5HP_1_E2 As Decimal = -0.5808D

    ''' <summary>
    ''' 5HP cooling set 2 has the same shape as 6HP set 2: plain letters A to F, and 2-suffixed
    ''' letters A2 to G2.
    ''' </summary>
    Private Const _miniHS8E_Cooling_5HP_2_A As Decimal = -2.9157D
    Private Const _miniHS8E_Cooling_5HP_2_B As Decimal = 10.009D
    Private Const _miniHS8E_Cooling_5HP_2_C As Decimal = -12.929D
    Private Const _miniHS8E_Cooling_5HP_2_D As Decimal = 7.8617D
    Private Const _miniHS8E_Cooling_5HP_2_E As Decimal = -2.1549D
    Private Const _miniHS8E_Cooling_5HP_2_F As Decimal = 0.2308D
    Private Const _miniHS8E_Cooling_5HP_2_A2 As Decimal = 256.458D
    Private Const _miniHS8E_Cooling_5HP_2_B2 As Decimal = -855.389D
    Private Const _miniHS8E_Cooling_5HP_2_C2 As Decimal = 1089.25D
    Private Const _miniHS8E_Cooling_5HP_2_D2 As Decimal = -659.595D
    Private Const _miniHS8E_Cooling_5HP_2_E2 As Decimal = 192.719D
    Private Const _miniHS8E_Cooling_5HP_2_F2 As Decimal = -24.375D
    Private Const _miniHS8E_Cooling_5HP_2_G2 As Decimal = 0.75137D

    ''' <summary>
    ''' 5HP cooling set 3 is the reverse case: it has a plain G (0.1849) but stops its 2-suffixed
    ''' letters at F2.
    ''' </summary>
    Private Const _miniHS8E_Cooling_5HP_3_A As Decimal = 10.972D
    Private Const _miniHS8E_Cooling_5HP_3_B As Decimal = -39.0412D
    Private Const _miniHS8E_Cooling_5HP_3_C As Decimal = 54.222D
    Private Const _miniHS8E_Cooling_5HP_3_D As Decimal = -37.503D
    Private Const _miniHS8E_Cooling_5HP_3_E As Decimal = 13.707D
    Private Const _miniHS8E_Cooling_5HP_3_F As Decimal = -2.5208D
    Private Const _miniHS8E_Cooling_5HP_3_G As Decimal = 0.1849D
    Private Const _miniHS8E_Cooling_5HP_3_A2 As Decimal = -37.49D
    Private Const _miniHS8E_Cooling_5HP_3_B2 As Decimal = 142.85D
    Private Const _miniHS8E_Cooling_5HP_3_C2 As Decimal = -194.5D
    Private Const _miniHS8E_Cooling_5HP_3_D2 As Decimal = 121.12D
    Private Const _miniHS8E_Cooling_5HP_3_E2 As Decimal = -33.936D
    Private Const _miniHS8E_Cooling_5HP_3_F2 As Decimal = 3.7496D

    Private Const _miniHS8E_Cooling_5HP_H As Decimal = 3.47D

    ''' <summary>
    ''' Every 4HP cooling set is complete from A to G and from A2 to G2. This makes 4HP the only
    ''' mini HS-8E cooling size whose three sets share one shape.
    ''' </summary>
    Private Const _miniHS8E_Cooling_4HP_1_A As Decimal = -6.874D
    Private Const _miniHS8E_Cooling_4HP_1_B As Decimal = 26.264D
    Private Const _miniHS8E_Cooling_4HP_1_C As Decimal = -40.813D
    Private Const _miniHS8E_Cooling_4HP_1_D As Decimal = 32.856D
    Private Const _miniHS8E_Cooling_4HP_1_E As Decimal = -14.3D
    Private Const _miniHS8E_Cooling_4HP_1_F As Decimal = 3.1902D
    Private Const _miniHS8E_Cooling_4HP_1_G As Decimal = -0.2728D
    Private Const _miniHS8E_Cooling_4HP_1_A2 As Decimal = 247.92D
    Private Const _miniHS8E_Cooling_4HP_1_B2 As Decimal = -951.57D
    Private Const _miniHS8E_Cooling_4HP_1_C2 As Decimal = 1486.8D
    Private Const _miniHS8E_Cooling_4HP_1_D2 As Decimal = -1203.4D
    Private Const _miniHS8E_Cooling_4HP_1_E2 As Decimal = 528.58D
    Private Const _miniHS8E_Cooling_4HP_1_F2 As Decimal = -117.56D
    Private Const _miniHS8E_Cooling_4HP_1_G2 As Decimal = 10.283D

    Private Const _miniHS8E_Cooling_4HP_2_A As Decimal = -7.9861D
    Private Const _miniHS8E_Cooling_4HP_2_B As Decimal = 27.829D
    Private Const _miniHS8E_Cooling_4HP_2_C As Decimal = -37.799D
    Private Const _miniHS8E_Cooling_4HP_2_D As Decimal = 25.406D
    Private Const _miniHS8E_Cooling_4HP_2_E As Decimal = -8.841D
    Private Const _miniHS8E_Cooling_4HP_2_F As Decimal = 1.58D
    Private Const _miniHS8E_Cooling_4HP_2_G As Decimal = -0.106D
    Private Const _miniHS8E_Cooling_4HP_2_A2 As Decimal = 333.542D
    Private Const _miniHS8E_Cooling_4HP_2_B2 As Decimal = -1152.24D
    Private Const _miniHS8E_Cooling_4HP_2_C2 As Decimal = 1549.25D
    Private Const _miniHS8E_Cooling_4HP_2_D2 As Decimal = -1026.57D
    Private Const _miniHS8E_Cooling_4HP_2_E2 As Decimal = 351.665D
    Private Const _miniHS8E_Cooling_4HP_2_F2 As Decimal = -59.722D
    Private Const _miniHS8E_Cooling_4HP_2_G2 As Decimal = 3.9257D

    Private Const _miniHS8E_Cooling_4HP_3_A As Decimal = 10.1377D
    Private Const _miniHS8E_Cooling_4HP_3_B As Decimal = -35.407D
    Private Const _miniHS8E_Cooling_4HP_3_C As Decimal = 47.993D
    Private Const _miniHS8E_Cooling_4HP_3_D As Decimal = -32.116D
    Private Const _miniHS8E_Cooling_4HP_3_E As Decimal = 11.215D
    Private Const _miniHS8E_Cooling_4HP_3_F As Decimal = -1.9373D
    Private Const _miniHS8E_Cooling_4HP_3_G As Decimal = 0.1311D
    Private Const _miniHS8E_Cooling_4HP_3_A2 As Decimal = -204.31D
    Private Const _miniHS8E_Cooling_4HP_3_B2 As Decimal = 747.66D
    Private Const _miniHS8E_Cooling_4HP_3_C2 As Decimal = -1080.27D
    Private Const _miniHS8E_Cooling_4HP_3_D2 As Decimal = 791.02D
    Private Const _miniHS8E_Cooling_4HP_3_E2 As Decimal = -311.04D
    Private Const _miniHS8E_Cooling_4HP_3_F2 As Decimal = 63.494D
    Private Const _miniHS8E_Cooling_4HP_3_G2 As Decimal = -5.0967D

    Private Const _miniHS8E_Cooling_4HP_H As Decimal = 2.82D

    ''' <summary>
    ''' The mini HTE heating groups follow the two-set layout. 6HP set 1 has five letters on each
    ''' side, A to E and A2 to E2.
    ''' </summary>
    Private Const _miniHTE_Heating_6HP_1_A As Decimal = -0.1761D
    Private Const _miniHTE_Heating_6HP_1_B As Decimal = 0.4782D
    Private Const _miniHTE_Heating_6HP_1_C As Decimal = -0.5028D
    Private Const _miniHTE_Heating_6HP_1_D As Decimal = 0.1411D
    Private Const _miniHTE_Heating_6HP_1_E As Decimal = -0.0181D
    Private Const _miniHTE_Heating_6HP_1_A2 As Decimal = 12.083D
    Private Const _miniHTE_Heating_6HP_1_B2 As Decimal = -33.159D
    Private Const _miniHTE_Heating_6HP_1_C2 As Decimal = 35.07D
    Private Const _miniHTE_Heating_6HP_1_D2 As Decimal = -10.595D
    Private Const _miniHTE_Heating_6HP_1_E2 As Decimal = 1.5661D

    ''' <summary>
    ''' 6HP HTE set 2 drops back to four letters on each side, A to D and A2 to D2.
    ''' </summary>
    Private Const _miniHTE_Heating_6HP_2_A As Decimal = -0.0071D
    Private Const _miniHTE_Heating_6HP_2_B As Decimal = 0.0274D
    Private Const _miniHTE_Heating_6HP_2_C As Decimal = 0.0191D
    Private Const _miniHTE_Heating_6HP_2_D As Decimal = -0.0036D
    Private Const _miniHTE_Heating_6HP_2_A2 As Decimal = -0.5899D
    Private Const _miniHTE_Heating_6HP_2_B2 As Decimal = 3.4574D
    Private Const _miniHTE_Heating_6HP_2_C2 As Decimal = 1.4939D
    Private Const _miniHTE_Heating_6HP_2_D2 As Decimal = -0.0786D

    ''' <summary>
    ''' The mini HTE heating scalars are named F for 6HP (4.5) and 5HP (3.81) but E for 4HP (2.73),
    ''' so the scalar name depends on the size.
    ''' </summary>
    Private Const _miniHTE_Heating_6HP_F As Decimal = 4.5D

    ''' <summary>
    ''' 5HP HTE heating set 1 has plain letters A to E but 2-suffixed letters only up to D2, so it
    ''' has no E2 to pair with E.
    ''' </summary>
    Private Const _miniHTE_Heating_5HP_1_A As Decimal = -0.3456D
    Private Const _miniHTE_Heating_5HP_1_B As Decimal = 0.8848D
    Private Const _miniHTE_Heating_5HP_1_C As Decimal = -0.8942D
    Private Const _miniHTE_Heating_5HP_1_D As Decimal = 0.3431D
    Private Const _miniHTE_Heating_5HP_1_E As Decimal = -0.0552D
    Private Const _miniHTE_Heating_5HP_1_A2 As Decimal = -0.5197D
    Private Const _miniHTE_Heating_5HP_1_B2 As Decimal = 3.2765D
    Private Const _miniHTE_Heating_5HP_1_C2 As Decimal = 1.465D
    Private Const _miniHTE_Heating_5HP_1_D2 As Decimal = -0.0132D

    ''' <summary>
    ''' 5HP HTE heating set 2 is the shortest set in the file on the plain side, with only A, B and
    ''' C, yet it still declares A2 through D2.
    ''' </summary>
    Private Const _miniHTE_Heating_5HP_2_A As Decimal = 0.0254D
    Private Const _miniHTE_Heating_5HP_2_B As Decimal = 0.0042D
    Private Const _miniHTE_Heating_5HP_2_C As Decimal = 0.0014D
    Private Const _miniHTE_Heating_5HP_2_A2 As Decimal = -0.5359D
    Private Const _miniHTE_Heating_5HP_2_B2 As Decimal = 2.6964D
    Private Const _miniHTE_Heating_5HP_2_C2 As Decimal = 1.5477D
    Private Const _miniHTE_Heating_5HP_2_D2 As Decimal = -0.0808D

    Private Const _miniHTE_Heating_5HP_F As Decimal = 3.81D

    ''' <summary>
    ''' Both 4HP HTE heating sets use the four-plus-four shape, A to D and A2 to D2.
    ''' </summary>
    Private Const _miniHTE_Heating_4HP_1_A As Decimal = 0.0336D
    Private Const _miniHTE_Heating_4HP_1_B As Decimal = -0.0776D
    Private Const _miniHTE_Heating_4HP_1_C As Decimal = 0.002D
    Private Const _miniHTE_Heating_4HP_1_D As Decimal = -0.0009D
    Private Const _miniHTE_Heating_4HP_1_A2 As Decimal = -0.3136D
    Private Const _miniHTE_Heating_4HP_1_B2 As Decimal = 1.5523D
    Private Const _miniHTE_Heating_4HP_1_C2 As Decimal = 1.8412D
    Private Const _miniHTE_Heating_4HP_1_D2 As Decimal = -0.0964D

    Private Const _miniHTE_Heating_4HP_2_A As Decimal = -0.0035D
    Private Const _miniHTE_Heating_4HP_2_B As Decimal = 0.0153D
    Private Const _miniHTE_Heating_4HP_2_C As Decimal = 0.0096D
    Private Const _miniHTE_Heating_4HP_2_D As Decimal = 0.0004D
    Private Const _miniHTE_Heating_4HP_2_A2 As Decimal = -0.2883D
    Private Const _miniHTE_Heating_4HP_2_B2 As Decimal = 1.3286D
    Private Const _miniHTE_Heating_4HP_2_C2 As Decimal = 1.631D
    Private Const _miniHTE_Heating_4HP_2_D2 As Decimal = -0.0787D

    Private Const _miniHTE_Heating_4HP_E As Decimal = 2.73D

    ''' <summary>
    ''' Each mini HTE cooling size has a single unnumbered set: A to D, A2 to D2, and then two
    ''' scalars, E and F. Its A2 and C2 are negative at every size.
    ''' </summary>
    Private Const _miniHTE_Cooling_6HP_A As Decimal = 0.0866D
    Private Const _miniHTE_Cooling_6HP_B As Decimal = 0.3532D
    Private Const _miniHTE_Cooling_6HP_C As Decimal = 0.7701D
    Private Const _miniHTE_Cooling_6HP_D As Decimal = -0.0364D
    Private Const _miniHTE_Cooling_6HP_A2 As Decimal = -0.0485D
    Private Const _miniHTE_Cooling_6HP_B2 As Decimal = 0.1075D
    Private Const _miniHTE_Cooling_6HP_C2 As Decimal = -0.0649D
    Private Const _miniHTE_Cooling_6HP_D2 As Decimal = 0.0409D
    ''' <summary>
    ''' The E scalars for HTE cooling are carried to six decimal places and all lie just above 1:
    ''' 1.089622 for 6HP, 1.029159 for 5HP and 1.090115 for 4HP.
    ''' </summary>
    Private Const _miniHTE_Cooling_6HP_E As Decimal = 1.089622D
    ''' <summary>
    ''' The F scalars for HTE cooling fall with size, from 4.35 to 3.5 to 2.88. Each is below the
    ''' HTE heating scalar of the same size, except 4HP, where cooling (2.88) is above heating
    ''' (2.73).
    ''' </summary>
    Private Const _miniHTE_Cooling_6HP_F As Decimal = 4.35D

    Private Const _miniHTE_Cooling_5HP_A As Decimal = 0.0795D
    Private Const _miniHTE_Cooling_5HP_B As Decimal = 0.1957D
    Private Const _miniHTE_Cooling_5HP_C As Decimal = 0.6381D
    Private Const _miniHTE_Cooling_5HP_D As Decimal = -0.0203D
    Private Const _miniHTE_Cooling_5HP_A2 As Decimal = -0.0503D
    Private Const _miniHTE_Cooling_5HP_B2 As Decimal = 0.1111D
    Private Const _miniHTE_Cooling_5HP_C2 As Decimal = -0.0662D
    Private Const _miniHTE_Cooling_5HP_D2 As Decimal = 0.0436D
    Private Const _miniHTE_Cooling_5HP_E As Decimal = 1.029159D
    Private Const _miniHTE_Cooling_5HP_F As Decimal = 3.5D

    Private Const _miniHTE_Cooling_4HP_A As Decimal = 0.0265D
    Private Const _miniHTE_Cooling_4HP_B As Decimal = 0.1981D
    Private Const _miniHTE_Cooling_4HP_C As Decimal = 0.517D
    Private Const _miniHTE_Cooling_4HP_D As Decimal = -0.013D
    Private Const _miniHTE_Cooling_4HP_A2 As Decimal = -0.054D
    Private Const _miniHTE_Cooling_4HP_B2 As Decimal = 0.1263D
    Private Const _miniHTE_Cooling_4HP_C2 As Decimal = -0.0847D
    Private Const _miniHTE_Cooling_4HP_D2 As Decimal = 0.0491D
    Private Const _miniHTE_Cooling_4HP_E As Decimal = 1.090115D
    Private Const _miniHTE_Cooling_4HP_F As Decimal = 2.88D

#End Region

End Class
