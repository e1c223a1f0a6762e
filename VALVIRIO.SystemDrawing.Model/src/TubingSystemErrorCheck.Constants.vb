' Declares the constants and small data shapes used by the partial error-check class. These
' include numeric codes for system checks and error-check items, keys that pick a system family's
' rows in the check table, and temperature condition codes built from base values plus fixed
' offsets. It also declares enums for central-control, parameter, link-mix, power-supply and
' thermo-target results. Several enums take implicit values from declaration order, and some
' members share a value, so both the position and the number of a member matter when editing.
Imports System.Resources

Partial Public Class TubingSystemErrorCheck
    '本クラスにて使用する定数のデータを格納します

#Region "構成情報のエラーチェック"
#Region "定数"
#Region "配管図表示(唯一(フレーム上))"
    ''' <summary>
    ''' SDO保存に必要な情報を格納します
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure ErrorIconInformation
        Public centralControlImageKey As Integer '個別制御の際結びつけられるイメージ部品のLineNumberキー
        ''' <summary>
        ''' Both keys of a new ErrorIconInformation are 0, so a zero key cannot be told apart from
        ''' one that was never set.
        ''' </summary>
        Public sdoImageShapeKey As Integer
    End Structure

#End Region

#Region "システムチェック一覧"
    '参照資料
    '設定チェック、スタートアップチェック、ノーマル上下限チェック、アクティブルール、コーディングルール

    ''' <summary>
    ''' 番号は連番ではありません。
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SystemCheckKeys As Integer
        'トータル-----------------------------------
        トータル = 1001
        ''' <summary>
        ''' Codes are compared by number, and VB accepts duplicate values in an enum without
        ''' complaint. A new member therefore needs an unused number. 1186 is the next free code
        ''' below HideOffset, and 10023 is the next one above the 10020 group.
        ''' </summary>
        Ou_台数 = 1002
        Iu_接続台数 = 1003

        ''' <summary>
        ''' Codes 1004–1010 here are reused as different items in ErrorCheckItemKeys, so a raw
        ''' integer must be read together with the enum it came from.
        ''' </summary>
        Ou_馬力合計 = 1004
        Ou_冷房合計_kW = 1005
        Ou_暖房合計_kW = 1006

        Iu_冷房定格合計_kW = 1007
        Iu_冷房補正合計_kW = 1008
        Iu_暖房定格合計_kW = 1009
        Iu_暖房補正合計_kW = 1010

        ''' <summary>
        ''' Capacity-code totals take 1011 for Iu_ and 1012 for Ou_, the reverse of the Ou_-first
        ''' order used for 1002 and 1003.
        ''' </summary>
        Iu_容量コード合計 = 1011
        Ou_容量コード合計 = 1012

        室内外容量比 = 1013

        '配管--------------------------------------
        液管総延長_実長 = 1014
        最遠配管長_実長 = 1015
        最遠配管長_相当長 = 1016

        第一分岐後の最遠実長 = 1017 'Lc
        第一分岐後の最遠相当長Li = 1018
        室外機間の最遠相当長LO = 1019

        メイン配管最大実長 = 1020 'メイン配管最大実長
        メイン配管最大相当長 = 1021 'メイン配管最大相当長
        末端分岐から室内ユニットまでの最大実長 = 1022 'Lm
        シングルFSユニットから分岐後のFS_室内ユニット最大相当長 = 1023 'l1

        FSユニット3シリーズ_Iu間の最大実長 = 1024
        FSユニット4シリーズ_Iu間の最大実長 = 1025
        分岐管_FSユニット4シリーズ間の最遠相当長 = 1026

        マルチポートFS_Iu最大実長 = 1027 'シングルポートFS_Iu最大実長

        Ou_接続配管_最大相当長 = 1028 'Lic
        分岐部間の最大相当長 = 1029


        ''' <summary>
        ''' The head-difference checks run from 1030 to 1037. The H labels reappear with other codes
        ''' later (H4 at 1085, H3 at 1086), so the label alone does not identify a code.
        ''' </summary>
        Ou_落差最大値 = 1030 'Hmax
        Ou_落差最小値 = 1031
        Iu_落差最大値_Ouより上 = 1032
        Iu_落差最小値_Ouより下 = 1033

        Ou_Iu間落差_H1 = 1034
        Iu間落差_H2 = 1035
        Ou間落差_H3 = 1036
        同一FS接続でグループ制御されたIu間落差実長_H4 = 1037

        限界濃度 = 1038
        追加冷媒量 = 1039
        冷媒量合計 = 1040

        マルチFSの分岐後総配管長実長_4ポート = 1041
        マルチFSの分岐後総配管長実長_6ポート = 1042

        ''' <summary>
        ''' 1043 and 1044 are followed in source by 1049, and only then by 1045–1048, so position in
        ''' this list says nothing about numeric order.
        ''' </summary>
        PMV_Iu最大実長 = 1043
        PMV_Iu最小実長 = 1044
        マルチFS後の室内間落差H5 = 1049

        メイン配管最大実長_ALL外調機用_L1 = 1045
        メイン配管最大相当長_ALL外調機用_L1e = 1046
        メイン配管最小実長_ALL外調機用_L1 = 1047
        メイン配管最小相当長_ALL外調機用_L1e = 1048


        シングルFS4シリーズ後の室内間落差H6 = 1050
        Iu_PMV間最大落差 = 1051


        FSユニットグループ最大相当長 = 1052
        Iu容量総和に対するWithDXCoil機容量合計の割合 = 1053

        ''' <summary>
        ''' 1054–1057 split the HWM-mixed head checks by whether the outdoor unit is above or below.
        ''' 1064, further down, carries the H5 name without either suffix.
        ''' </summary>
        HWM混在_室内機間落差H2_室外機が上 = 1054
        HWM混在_室内機間落差H2_室外機が下 = 1055
        HWM混在_HWM_室内機間落差H5_室外機が上 = 1056
        HWM混在_HWM_室内機間落差H5_室外機が下 = 1057
        HWM混在_HWM間落差 = 1058
        ALL外調室内機間落差 = 1059
        SHRM用IU間落差_Ex制限値_OUより下1 = 1060 '運転不可の高さ
        SHRM用IU間落差_Ex制限値_OUより下2 = 1061 '(本来は冷媒QlowLimitによって上下できる場合があるはず)

        ''' <summary>
        ''' The MiNi7 total liquid length has separate codes for the maximum (1062) and the minimum
        ''' (1063) rather than one range code.
        ''' </summary>
        MiNi7用_液管総延実長_最大 = 1062
        MiNi7用_液管総延実長_最小 = 1063

        HWM混在_HWM_室内機間落差H5 = 1064 'HWM混在_HWM_室内機間落差H5_室外機が上と同じ、チェックはしない
        分岐管間差の最大長_LC用 = 1065

        室外機から室内機_最短配管長_LC用 = 1066
        ユニットごとの最短配管長 = 1067

        ユニットごとの最遠配管長 = 1068 'Sist-7では最遠と最長が混在しており最遠配管長を採用 管長最遠と管長最著は同じデータ

        総配管長の最大値 = 1069
        液管総延長_相当長 = 1070

        マルチFSユニットUシリーズ_分岐後総配管実長_4ポート = 1071 'マルチFSユニット_Uシリーズ_分岐後総配管実長_4ポート
        マルチFSユニットUシリーズ_分岐後総配管実長_8ポート = 1072 'マルチFSユニット_Uシリーズ_分岐後総配管実長_8ポート
        マルチFSユニットUシリーズ_分岐後総配管実長_12ポート = 1073 'マルチFSユニット_Uシリーズ_分岐後総配管実長_12ポート

        ''' <summary>
        ''' The U-series FS length takes 1074, apart from the 3-series and 4-series codes 1024 and
        ''' 1025. FSユニット_室内機間最大実長 later takes yet another code, 1084.
        ''' </summary>
        FSユニットUシリーズ_Iu間の最大実長 = 1074 'FSユニット_Uシリーズ_ユニット間最大実長

        ''' <summary>
        ''' 1075–1077 and MFS配下の総配管長 1081–1083 further down have closely matching names but distinct
        ''' codes, so choose by number when adding a check.
        ''' </summary>
        MFS_1台配下の総配管実長_4port = 1075 'MFS配下の総延実長_4ポート
        MFS_1台配下の総配管実長_8_12port = 1076 'MFS配下の総延実長_8_12ポート
        MFS_1portあたりの最小配管実長 = 1077 'マルチFS_1portあたりの最小配管実長

        CapacityRatio_HP_日本用 = 1078 'Capacity Ratio
        CapacityRatio_Rank_日本用 = 1079 'Capacity Ratio

        'HideOffset----------------------------------------------------------------------
        HideOffset = 10000

        'SMMS用チェック
        IndoorCount_Min = 10001

        'サーモ「油不足対策」「吐出」-------------------------------------------------------------

        Temp_InDB_Cool = 10010
        ''' <summary>
        ''' The thermo input codes run from 10010 to 10019, above HideOffset, leaving 10002–10009
        ''' unused.
        ''' </summary>
        Temp_InWB_Cool = 10011
        Temp_InRH = 10012
        Temp_InDB_Heat = 10013

        Temp_OutDB_Cool = 10014
        Temp_OUtWB_Heat = 10015

        Temp_AFA_InWB_Cool = 10016
        Temp_AFA_InDB_Heat = 10017
        Temp_AFA_InDB_Cool = 10018
        Temp_AFA_RH = 10019

        'Dx関連-----------------------------------------------------------------------------
        AFAunit_Ratio = 10020
        ''' <summary>
        ''' AFAunit_Ratio, AFADxUnit_Ratio and AFAunit_RatioU take 10020, 10021 and 10022. The last
        ''' of these is declared among the 1080-range items.
        ''' </summary>
        AFADxUnit_Ratio = 10021

        ''' <summary>
        ''' PressureLoss drops back to 1080 after the 10000+ members. Enum values need not ascend in
        ''' source, and Enum.GetValues returns them sorted by value, not by declaration.
        ''' </summary>
        PressureLoss = 1080

        MFS配下の総配管長_4port = 1081
        MFS配下の総配管長_8_12port = 1082
        MFS配下の最短配管長 = 1083

        FSユニット_室内機間最大実長 = 1084
        室外機間落差_H4 = 1085
        FS配下分岐の室内機間落差_H3 = 1086

        HWM間落差_SHRMu = 1087
        外気処理ユニット室外機間落差 = 1088

        AFAunit_RatioU = 10022

        液管総延長_実長_上下限制限 = 1089

        最遠配管長_実長_上下限制限 = 1090

        最遠配管_最短配管_差分 = 1091

        ''' <summary>
        ''' From 1092 to 1185 the codes follow one another without gaps. The H1 check has a plain
        ''' code, 1034, and below and above variants, 1093 and 1094.
        ''' </summary>
        Iu_合計容量比 = 1092
        Ou_Iu間落差_H1_下 = 1093
        Ou_Iu間落差_H1_上 = 1094
        FS配管重量負荷バランス = 1095
        ''' <summary>
        ''' The five branch-pipe length codes are not in suffix order. LGHGN1 takes the highest
        ''' code, 1100, while LGHGN2 has 1096 and LGHGN3 has 1097.
        ''' </summary>
        Ou_分岐配管_最大実長_LGHGN2 = 1096
        Ou_分岐配管_最大実長_LGHGN3 = 1097
        Ou_分岐配管_最大実長_LG = 1098
        Ou_分岐配管_最大実長_LH = 1099
        Ou_分岐配管_最大実長_LGHGN1 = 1100
        ''' <summary>
        ''' The refrigerant-level codes give L1–L3 for the maximum (1101–1103) but only L1 and L2
        ''' for the minimum (1104–1105).
        ''' </summary>
        MultiNoOutdoor_RefrigLevel_Max_L1 = 1101
        MultiNoOutdoor_RefrigLevel_Max_L2 = 1102
        MultiNoOutdoor_RefrigLevel_Max_L3 = 1103
        MultiNoOutdoor_RefrigLevel_Min_L1 = 1104
        MultiNoOutdoor_RefrigLevel_Min_L2 = 1105
        TU間長さl1_実長 = 1106
        TU間長さl10_実長 = 1107
        座標補正用距離_y1 = 1108
        座標補正用距離_x1 = 1109
        TU間最大長L1_ALL外調機用 = 1110
        TU間最大長L2_ALL外調機用 = 1111
        TU間最大長L3_ALL外調機用 = 1112
        TU間最大長L4_ALL外調機用 = 1113
        Ou_種類 = 1114
        全外調用_Iu最大実長 = 1115
        全外調用_Iu落差最大値 = 1116
        全外調用_Iu落差最小値 = 1117
        全外調用_Iu最小実長 = 1118
        Iu間落差_H4_ALL外調機用 = 1119
        全外調用_隣接するIU間の距離 = 1120
        全外調用_ULB台数 = 1121
        集計機器の冷房補正kWの合計 = 1122
        ＦＳコモンから下位分岐までの管台数制限 = 1123
        ＦＳコモンから下位分岐までの総実長制限 = 1124
        ＦＳユニットの接続条件 = 1125
        ＦＳ接続Ou間総実長 = 1126
        ＦＳ接続Ou間総高低差 = 1127
        分岐枝管_最大相当長L20 = 1128
        分岐枝管_最大相当長L18 = 1129
        分岐枝管_最大相当長L16 = 1130
        分岐枝管_最大相当長L14 = 1131
        分岐枝管_最大相当長L12 = 1132
        第一分岐後の間の落差Ex制限値_OUより上 = 1133
        第一分岐後の間の落差Ex制限値_OUより下 = 1134
        Ou_接続配管_最大相当長Lst1 = 1135
        Ex過酷条件下での定格冷房能力_Ou1 = 1136
        Ex過酷条件下での定格冷房能力_Ou2 = 1137
        リニア途中制御弁間最大実長_L1実 = 1138
        リニア途中制御弁間最大実長_L1相当 = 1139
        リニア途中制御弁間最大実長_L2R1実 = 1140
        リニア途中制御弁間最大実長_L2R2実 = 1141
        リニア途中制御弁間最大実長_L2R1R2実 = 1142
        リニア途中制御弁間最大実長_L2R1相当 = 1143
        リニア途中制御弁間最大実長_L2R2相当 = 1144
        リニア途中制御弁間最大実長_L2R1R2相当 = 1145
        Ou_接続配管_実長 = 1146
        第一分岐前の室内機容量の最大値 = 1147
        第一分岐前の室内機容量の最小値 = 1148
        実長条件枝管範囲内 = 1149
        室内外馬力合計は室内機範囲最大値以内 = 1150
        Iu_間曲げからベンド支持台まで = 1151
        接続管の最大相当長 = 1152
        ''' <summary>
        ''' The head limits 1153–1158 pair each bound with two system variants. Only the maximum
        ''' also gets Ratio30OVER forms, which gives four maximum codes and two minimum codes.
        ''' </summary>
        Iu_落差最大値_標準システム_Ratio30OVER = 1153
        Iu_落差最大値_標準システム = 1154
        Iu_落差最大値_CityMulti_Ratio30OVER = 1155
        Iu_落差最大値_CityMulti = 1156
        Iu_落差最小値_標準システム = 1157
        Iu_落差最小値_CityMulti = 1158
        小分岐後端から室内ユニットまでの最大実長_700クラスのKP = 1159
        小分岐後端から室内ユニットまでの最大実長_算式結果_700クラスのKP = 1160
        小分岐後端から室内ユニットまでの最大実長_1400_2240クラスのKP = 1161
        小分岐後端から室内ユニットまでの最大実長_算式結果_1400_2240クラスのKP = 1162
        ''' <summary>
        ''' From 1163 to 1182 the names switch to English. Each Sub-suffixed member sits one above
        ''' its base, e.g. TotalLengthMain 1168 and TotalLengthSub 1169, or DuctType 1177 and
        ''' DuctTypeSub 1178.
        ''' </summary>
        CapacityRatio_kW_InOut = 1163
        CapacityRatio_InOut = 1164
        CapacityRatio_HpStable_InOut = 1165
        CapacityRatio_kWStable_InOut = 1166
        TotalCapacityDensity = 1167
        TotalLengthMain = 1168
        TotalLengthSub = 1169
        CapacityRatioR1 = 1170
        TotalCapaIuDivR1Max = 1171
        TotalCapaIuDivR2Max = 1172
        TotalIMSIuVolMax = 1173
        RoomAirconIuMinQty = 1174
        TotalRelevance = 1175
        TotalRelevanceSub = 1176
        DuctType = 1177
        DuctTypeSub = 1178
        AddChargeGW = 1179
        ControlBoardCount = 1180
        TubingSystem = 1181
        H1実長 = 1182
        落差_エリア内最低機器_他エリア内最低機器 = 1183
        室内機と室外機の高低差_相当長 = 1184
        室内機と室外機の高低差_実長 = 1185
    End Enum

    ''' <summary>
    ''' Error check items by their check number; each name ends in its number (Total_HP is 1004).
    ''' </summary>
    Public Enum ErrorCheckItemKeys As Integer
        ''' <summary>
        ''' Numbering has gaps: 1038, 1054–1058, 1060–1061, 1064–1066, 1070–1077, 1080 and 1087–1088
        ''' are absent. A number unused here may still be a live code in SystemCheckKeys.
        ''' </summary>
        Total_HP = 1004
        Capacity_in_Outdoor_input_kW_1005 = 1005
        Capacity_in_Outdoor_input_kW_nominal_1006 = 1006
        ER_III_input_Power_1007 = 1007
        ER_III_cooling_capacity_1008 = 1008
        ER_III_heating_capacity_1009 = 1009
        Capacity_of_all_indoor_unit_standard_1010 = 1010
        No_of_connected_Indoor_unit_not_divided_by_100_1011 = 1011
        Outdoor_unit_Total_connected_length_actual_length_1012 = 1012
        HP_Rate1_1013 = 1013
        Piping_Size_main1_1014 = 1014
        Piping_Size_main2_1015 = 1015
        Piping_Size_main3_1016 = 1016
        Piping_Size_main4_1017 = 1017
        Piping_Size_main5_1018 = 1018
        Piping_Size_main6_1019 = 1019
        Piping_Size_main7_1020 = 1020
        Piping_Size_main8_1021 = 1021
        Piping_Size_main9_1022 = 1022
        Piping_Size_main10_1023 = 1023
        Piping_Size_main11_1024 = 1024
        Piping_Size_branch1_1025 = 1025
        Piping_Size_branch2_1026 = 1026
        Piping_Size_branch3_1027 = 1027
        Piping_Size_branch4_1028 = 1028
        Piping_Size_branch5_1029 = 1029
        Piping_Size_branch6_1030 = 1030
        Piping_Size_branch7_1031 = 1031
        Piping_Size_branch8_1032 = 1032
        Piping_Size_branch9_1033 = 1033
        Piping_Size_branch10_1034 = 1034
        Piping_Size_branch11_1035 = 1035
        Piping_Size_branch12_1036 = 1036
        Piping_Size_branch13_1037 = 1037
        Re_L_L_1039 = 1039
        f_refrigerant_charged_in_the_indoor_units_1040 = 1040
        Re_L_L0_1041 = 1041
        Re_L_L1_1042 = 1042
        Re_L_Lm_1043 = 1043
        Re_L_Ln_1044 = 1044
        Re_L_L2_1045 = 1045
        ''' <summary>
        ''' Re_L_L2 appears twice and is told apart only by the numeric suffix, 1045 and 1046.
        ''' </summary>
        Re_L_L2_1046 = 1046
        Re_L_L3_1047 = 1047
        L_ReAcc_1048 = 1048
        Piping_size_about_ME_side_branch_1049 = 1049
        Piping_size_about_IU_side_branch_1050 = 1050
        Re_L_L6_1051 = 1051
        Re_L_L7_1052 = 1052
        KH_Check_SMMS_K_1053 = 1053
        Re_L_L_acc_1059 = 1059
        Re_L_PipingSize_1062 = 1062
        Re_G_PipingSize_1063 = 1063
        Piping_Size_Cool_Check_1067 = 1067
        Piping_Size_branch_1068 = 1068
        Piping_Size_main_1069 = 1069
        HP_Rank_Rate1_1078 = 1078
        HP_Rank_Rate2_1079 = 1079
        Piping_size_Ball_valve_size_1081 = 1081
        Piping_size_Ball_valve_size_set_1082 = 1082
        Piping_size_main_Ball_valve_tube_size_set_1083 = 1083
        Pipesize_after_Ball_valve_in_ME_side_branch_1084 = 1084
        Pipesize_after_Ball_valve_in_IU_side_branch_1085 = 1085
        Pipesize_LEV_side_tube_size_1086 = 1086
        Pipesize_HPC_side_tube_size_1089 = 1089
        Pipesize_HPC_and_bypass_tube_size_1090 = 1090
        Pipesize_Suction_tube_size_1091 = 1091
    End Enum

#End Region
#End Region

#Region "サーモ入力"
    ''' <summary>
    ''' 外気処理ユニット用の特別なデータ構造を保存可能にする
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum TemperaTypes As Integer
        none = 0 'アプリ内特殊値扱いでnone anti-pattern を許可

        '1:7標準の場合
        OutDoorDBCooling = 1 '冷房8
        OutDoorWBHeating = 2 '暖房8
        IndoorDBCooling = 3 '冷房27
        IndoorWBCooling = 4 '冷房19.0
        IndoorRHCooling = 5 '冷房65
        IndoorDBHeating = 6 '暖房20
        IntakeAirWBCooling = 7 '冷房27
        IntakeAirDBHeating = 8 '暖房15
        IntakeAirDBCooling = 9 '冷房33.0
        IntakeAirRHCooling = 10 '冷房60.0

        IuCoolDB_CME_DxCoil = 11 '冷房35.0
        IuCoolWB_CME_DxCoil = 12 '冷房27

        DuctSensibleDBCooling = 13
        DuctSensibleRHCooling = 14
        ''' <summary>
        ''' The later DxCoil pair, 15 and 16, sits beside 11 and 12 rather than replacing them, so
        ''' both generations keep their own code.
        ''' </summary>
        IuCoolDB_CME_DxCoil2025 = 15 '2025年以降温度上昇品番
        IuCoolWB_CME_DxCoil2025 = 16

        'Offset処理
        FlexAirOffset = 10000
        ''' <summary>
        ''' IndoorDBCoolingFlexAirStandOffset equals FlexAirOffset (10000), so the two names share
        ''' one value and Enum.ToString for 10000 may return either. The other FlexAir offsets step
        ''' by 10000 to 20000, 30000 and 40000.
        ''' </summary>
        IndoorDBCoolingFlexAirStandOffset = FlexAirOffset
        IndoorWBCoolingFlexAirStandOffset = FlexAirOffset * 2
        IndoorDBCoolingFlexAirUSeriesOffset = FlexAirOffset * 3
        IndoorWBCoolingFlexAirUSeriesOffset = FlexAirOffset * 4

        ''' <summary>
        ''' USeriesDxKitOffset is itself a member with value 100, used as the step inside the DxKit
        ''' block below.
        ''' </summary>
        USeriesDxKitOffset = 100
        ''' <summary>
        ''' The DxKit block starts at 50000 and steps by 100: DB cooling 50000, WB cooling 50100, DB
        ''' heating 50200. Base codes 1–16 are all below 100, so for example 50100 + 4 = 50104 stays
        ''' below the next block at 50200.
        ''' </summary>
        IndoorDBCoolingUSeriesDxKitOffset = FlexAirOffset * 5
        IndoorWBCoolingUSeriesDxKitOffset = FlexAirOffset * 5 + USeriesDxKitOffset
        IndoorDBHeatingUSeriesDxKitOffset = FlexAirOffset * 5 + USeriesDxKitOffset * 2
    End Enum
#End Region

#Region "その他データ構造"

    '他領域の構造を持つため隠蔽化（Publicにすることでジェネリクスを拡張できる）
    Private Structure SysInfoErrText
        ''' <summary>
        ''' The text comes as two pairs, Des/Adv and Des2/Adv2. A default instance holds Nothing in
        ''' all four, so each must be assigned before it is used as a string.
        ''' </summary>
        Public Des As String
        Public Adv As String

        Public Des2 As String
        Public Adv2 As String

        ''' <summary>
        ''' Unit is 0 in a default instance, whatever name PhysicalUnitType gives to 0.
        ''' </summary>
        Public Unit As GlobalModule.PhysicalUnitType
    End Structure 'テキスト変換用

#End Region
#End Region

#Region ""

#Region "定数"
    ''' <summary>
    ''' Members have no explicit values, so each takes its position from 0: EnergyMonitorInterface
    ''' is 0, DDC is 8 and TU2CLinkError is 18. Inserting a member anywhere but the end shifts every
    ''' later value.
    ''' </summary>
    Private Enum CentralControlErrorListMessage As Integer
        ''' <summary>
        ''' エネルギーモニター入出力インターフェースエラー
        ''' </summary>
        ''' <remarks></remarks>
        EnergyMonitorInterface

        ''' <summary>
        ''' デジタル入出力ユニットエラー
        ''' </summary>
        ''' <remarks></remarks>
        DigitalIOInterface

        ''' <summary>
        ''' TCC-Link MAX
        ''' </summary>
        ''' <remarks></remarks>
        OutdoorUnitByLine

        ''' <summary>
        ''' TCC-Link MAX
        ''' </summary>
        ''' <remarks></remarks>
        IndoorUnitByLine

        ''' <summary>
        ''' セントラル～SHRM_e用インタフェース最大接続台数オーバー
        ''' </summary>
        ''' <remarks></remarks>
        SHRM_e

        ''' <summary>
        ''' 中継器(インターフェース)の適正数を超えています。
        ''' </summary>
        ''' <remarks></remarks>
        RelayInterface

        ''' <summary>
        ''' 室内外ユニットとセントラル混在時
        ''' </summary>
        ''' <remarks></remarks>
        SpecificationCoExistence

        ''' <summary>
        ''' 室内外ユニットとセントラル混在時
        ''' </summary>
        ''' <remarks></remarks>
        SpecificationCoExistenceRS485

        ''' <summary>
        ''' 全外気時4台以上のデジタルスクロール設置時はDDC仕様にできません。
        ''' </summary>
        ''' <remarks></remarks>
        DDC

        ''' <summary>
        ''' CentralController_LineConnectMax is 9 and ScheduleTimer_LineConnectMax is 10. The
        ''' separate _4 variant further down is 15.
        ''' </summary>
        CentralController_LineConnectMax

        ScheduleTimer_LineConnectMax

        ''' <summary>
        ''' HotWaterModuleConnect through DxCoilInterfaceConnect take 11 to 14, in declaration
        ''' order.
        ''' </summary>
        HotWaterModuleConnect
        AnotherInterfaceConnect
        IndoorUnitByTCCLink
        DxCoilInterfaceConnect

        CentralController_LineConnectMax_4

        ''' <summary>
        ''' アドレス分割条件に満たない組みあわせが存在します。
        ''' </summary>
        CentralController_IllegalControllerCombination

        IndoorUnitBySystem
        TU2CLinkError
    End Enum

    ''' <summary>
    ''' Termの代替
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum CheckParamType As Integer

        ''' <summary>
        ''' Values come from order, InUnitsByBMS 0 through GroupByAB 8, so reordering these lines
        ''' changes every stored or compared value.
        ''' </summary>
        InUnitsByBMS
        InUnitsByLine
        OutUnitsByLine

        RelayIFMax
        TotalMaxPerLine
        TotalMaxPerLineList

        UhIDU_byLinks
        UvIDU_bySystem

        GroupByAB

    End Enum

    ''' <summary>
    '''<para>F149から来る定数</para> 
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum MixedLinkElement As Integer

        ''' <summary>
        ''' Key　F149
        ''' </summary>
        ''' <remarks></remarks>
        CheckEnable

        ''' <summary>
        ''' Key　1,
        ''' </summary>
        ''' <remarks></remarks>
        NewOnly

        ''' <summary>
        ''' Key　2,
        ''' </summary>
        ''' <remarks></remarks>
        OldOnly

        ''' <summary>
        ''' Key　3
        ''' </summary>
        ''' <remarks></remarks>
        Mixed

        ''' <summary>
        ''' Key　8
        ''' </summary>
        ''' <remarks></remarks>
        OutdoorUnit


        ''' <summary>
        ''' Key　8 TU2Cでは、室内機とリモコンで上限台数が異なります。
        ''' </summary>
        ''' <remarks></remarks>
        IndoorUnit

        ''' <summary>
        ''' RemoteController is 6 and Ventilator is 7. The Key numbers in the summaries above are
        ''' not member values, since OutdoorUnit is 4 and IndoorUnit is 5.
        ''' </summary>
        RemoteController

        Ventilator

        CentralController
        ScheduleTimer


        ''' <summary>
        ''' [Max] is 10, one past ScheduleTimer and equal to the count of members before it, so new
        ''' members go above it to keep that. The brackets only escape the identifier Max.
        ''' </summary>
        [Max]
    End Enum

    ''' <summary>
    ''' Drawing.SystemCheckTable.xlsxの「Key」に外部キーを設定します
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SysCheckTableKeys As Integer
#Region "IGNORE「」"
        'サーモチェックなどの共通パラメータ Table Key 「一番上、Header」


        'SMMS_e_Standard
        none = 0
        ''' <summary>
        ''' Keys are grouped by hundreds per system family: SMMS_e takes 101–105, SHRM_e 201 and
        ''' Mini_SMMS_e 301–303.
        ''' </summary>
        SMMS_e_Standard = 101 'Special_List_v1

        'SMMS_e_DDC_AllFreshAir
        SMMS_e_DDC = 102 'Special_List_v1
        SMMS_e_AllFreshAir = 103 'Special_List_v1
        SMMS_e_SaveRef = 104

        SMMS_e_DDC_SP = 105

        'SHRM_e
        SHRM_e = 201

        'Mini_SMMS_e
        Mini_SMMS_e = 301 'Special_List_v1
        MiNi_SMMSe_8_10HP = 302 'Special_List_v2
        MiNi_SMMS_e_AllRooftop = 303

        '横吹VRF
        SideBlowVRF_401 = 401 '横吹VRF  Special_List_v1
        SideBlowVRF_402 = 402
        SideBlowVRF_403 = 403
        SideBlowVRF_404 = 404
        SideBlowVRF_405 = 405
        SideBlowVRF_406 = 406

        'Mini_SMMS
        Mini_SMMS = 501  '変更点なし
        Mini_SMMS_502 = 502
        Mini_SMMS_R32 = 503  'S10 Special_List_v2
        ''' <summary>
        ''' SideBlowVRF_R32 sits in the 500 group at 504, not with the other side-blow keys 401–406.
        ''' </summary>
        SideBlowVRF_R32 = 504

        'Mini_SMMS_7
        SMMS_7 = 601
        SMMS_7_DDC = 602
        SMMS_7_AllFreshAir = 603

        Mini_SMMS_7 = 701

        ''' <summary>
        ''' The 800 group skips 803: SMMS_u_AFA_OverSea is 802 and SHRM_Advance_3pipe is 804.
        ''' </summary>
        SMMS_u_Std_OverSea = 801

        '書き換え
        SMMS_u_AFA_OverSea = 802 'チェック項目と、定数一覧の追加をする 802
        SHRM_Advance_3pipe = 804
        SHRM_Advance_2pipe = 805
        SHRM_Advance_AllFreshAir = 806
        SMMS_u_NA = 807

        'SMMS-u
        SMMS_u_Standard = 1000

        ''' <summary>
        ''' The LC keys run from 1001 to 1007 directly after SMMS_u_Standard 1000. One more LC key,
        ''' LC_SPI_R32_CoolingOnly, takes 1008 after the 9999 aliases.
        ''' </summary>
        LC_DigitalInverter = 1001
        LC_SDI_orSMMS_uAFA = 1002 'LC_DigitalInverter用
        LC_DigitalInverterBIG = 1003 'Special_List_v1 'LC_DigitalInverter用と同じ
        LC_DigitalInverter_R32 = 1004 'Special_List_v1 'LC_DigitalInverter用と同じ
        LC_SuperDigitalInverter_R32 = 1005 'Special_List_v2 'LC_DigitalInverter用と同じ
        LC_StablePowerInverter = 1006  'LC_DigitalInverter用と同じ
        LC_FixedSpeed = 1007

        ''' <summary>
        ''' Four more names are declared equal to SMS_u_Renewal, so five members share 9999. They
        ''' compare equal, any of them selects the same key, and converting 9999 back to a name may
        ''' give any one of them.
        ''' </summary>
        SMS_u_Renewal = 9999 '仮 SMMS-u基本
        SM_u_Flex = SMS_u_Renewal ' SMMS-u Flex →  SMS_u_Renewal と同じのため、変更減少
        SM_u_Flex_AFA = SMS_u_Renewal 'SMMS-u Flex AFA →  SMS_u_Renewal と同じのため、変更減少
        SM_u_R32JP = SMS_u_Renewal ' SMMS-u R32JP →  SMS_u_Renewal と同じのため、変更減少
        SM_u_R32JP_AFA = SMS_u_Renewal ' SMMS-u R32JP AFA →  SMS_u_Renewal と同じのため、変更減少

        LC_SPI_R32_CoolingOnly = 1008

        ''' <summary>
        ''' SMMS_i_FLEX 2000, Super_Multi_mini 3000–3003, SMMS_i 4000 and SMMS_i_Renewal 5000 each
        ''' open a new thousand.
        ''' </summary>
        SMMS_i_FLEX = 2000

        Super_Multi_mini = 3000 ' Special_List_v1
        SuperMulti_mini1fan = 3001
        SM_MiniR32_1fan = 3002 ' 追加 2020/07/28
        SM_MiniR32_2fan = 3003 ' 追加 2021/02/17
        SMMS_i = 4000

        SMMS_i_Renewal = 5000

        FlexAir_SMMS = 6000
        FlexAir_SideBlow = 6001
        FlexAir_2Series_SideBlow = 6002

        SMMS_JPN = 7000 ' 2022リニューアル明治の国内専用システム・マルチ

        ''' <summary>
        ''' The RAC keys 10001–10005 and the PAC keys 10502–10504 lie above 9999, so the aliased
        ''' value is not the largest key.
        ''' </summary>
        RAC_Daiseikai9_R32 = 10001 'Kit系
        RAC_Daiseikai_R410A = 10002
        RAC_Inverter_R32 = 10003 'R32 -> R410A インバータ
        RAC_Inverter_R410A = 10004
        RAC_FixedSpeed = 10005

        PACCustom_MidTemp = 10502
        PACCustom_FarmSPEG = 10503
        LargePAC = 10504

        'DxDDC系
        'TESTのためDXDDC作成時は、数値を漸増させること
        IMS_R410A = 20000
        ''' <summary>
        ''' IMS_R410A 20000 and IMS_R32 20001 are the two highest values in this enum.
        ''' </summary>
        IMS_R32 = 20001
#End Region
    End Enum

    ''' <summary>
    ''' None is 0, and the named power-supply cases follow implicitly from 1 to 8 in declaration
    ''' order, from 機器有り_電源配線無し at 1 to 配線未接続室内機有り at 8.
    ''' </summary>
    Public Enum ErrorCheck_PowerSupply As Integer
        None = 0

        機器有り_電源配線無し

        未接続の電源配線有り

        複数種類の室内機に接続

        異なる電源性能の室内機同士を接続
        室外機側と室内機側に接続
        ループ配線
        漏電ブレーカー無し
        配線未接続室内機有り

    End Enum

    ''' <summary>
    ''' サーモ・デフロ警告チェックの対象を示す
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum FlexAirTempAreaCheck

        ''' <summary>
        ''' With no As clause, the underlying type is Integer. OU_And_IU is 0 and IU is 1, so an
        ''' unassigned variable of this type reads as OU_And_IU.
        ''' </summary>
        OU_And_IU
        IU
    End Enum

#End Region


#End Region

End Class
