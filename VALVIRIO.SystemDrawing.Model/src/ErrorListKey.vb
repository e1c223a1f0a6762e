''' <summary>
''' Holds only Friend string constants, so the keys are fixed at compile time and usable only from
''' code in this assembly; the class has no methods or state. Most checks get a Des-prefixed and an
''' Adv-prefixed key side by side, though some have only one of the two. Values are mostly "D0063M"
''' plus four digits, but two use "D0001F" and one uses "D0001M", and the file is not in numeric
''' order. A few values are shared by different names, for example "D0063M0250", "D0063M0311" and
''' "D0063M0325", so a lookup keyed on the value cannot tell which name produced it.
''' </summary>
Public Class ErrorListKey

#Region "機器エラー"
    Friend Const DesOuIu未設置 As String = "D0063M0019"
    Friend Const AdvOuIu未設置 As String = "D0063M0020"
    Friend Const Desリモコンなし As String = "D0063M0021"
    Friend Const Advリモコンなし As String = "D0063M0022"
    Friend Const Des温度 As String = "D0063M0023"
    Friend Const Adv温度_InCoolDB As String = "D0063M0024"
    Friend Const Adv温度_InCoolWB As String = "D0063M0025"
    Friend Const Adv温度_InCoolRH As String = "D0063M0026"
    Friend Const Adv温度_InHeatDB As String = "D0063M0027"
    Friend Const Adv温度_OuCoolDB As String = "D0063M0028"
    Friend Const Adv温度_OuHeatWB As String = "D0063M0029"
    Friend Const Des配管なし As String = "D0063M0030"
    Friend Const Adv配管なし As String = "D0063M0031"
    Friend Const Des配管長0 As String = "D0063M0032"
    Friend Const Adv配管長0 As String = "D0063M0033"
    Friend Const DesOu配管長0 As String = "D0063M0034"
    Friend Const AdvOu配管長0 As String = "D0063M0035"
    Friend Const Des機器未接続 As String = "D0063M0036"
    Friend Const Adv機器未接続 As String = "D0063M0037"
    Friend Const Desループ接続 As String = "D0063M0038"
    Friend Const Advループ接続 As String = "D0063M0039"
#End Region
#Region "グルーピング禁止・警告エラー"
    Friend Const DesIu冷房要求 As String = "D0063M0040"
    Friend Const AdvIu冷房要求 As String = "D0063M0041"
    Friend Const DesIu顕熱要求 As String = "D0063M0042"
    Friend Const AdvIu顕熱要求 As String = "D0063M0043"
    Friend Const DesIu暖房要求 As String = "D0063M0044"
    Friend Const AdvIu暖房要求 As String = "D0063M0045"
    Friend Const Des室要求負荷 As String = "D0063M0046"
    Friend Const Adv室冷房要求 As String = "D0063M0047"
    Friend Const Adv室顕熱要求 As String = "D0063M0048"
    Friend Const Adv室暖房要求 As String = "D0063M0049"
    Friend Const Desヘッダ下流容量 As String = "D0063M0050"
    Friend Const Advヘッダ下流容量 As String = "D0063M0051"
    Friend Const DesFS下流容量 As String = "D0063M0052"
    Friend Const AdvFS下流容量 As String = "D0063M0053"
    Friend Const DesFS下流台数 As String = "D0063M0054"
    Friend Const AdvFS下流台数 As String = "D0063M0055"
    Friend Const DesFS4下流配管長 As String = "D0063M0060"
    Friend Const AdvFS4下流配管長 As String = "D0063M0061"
    Friend Const DesFS3下流グループ As String = "D0063M0062"
    Friend Const AdvFS3下流グループ As String = "D0063M0063"
    Friend Const Des外調機台数 As String = "D0063M0066"
    Friend Const Adv外調機台数 As String = "D0063M0067"
    Friend Const Des外調機容量比 As String = "D0063M0068"
    Friend Const Adv外調機容量比 As String = "D0063M0069"
    Friend Const Des外調機落差 As String = "D0063M0070"
    Friend Const Adv外調機落差 As String = "D0063M0071"
    Friend Const DesDx10超と標準 As String = "D0063M0072"
    Friend Const AdvDx10超と標準 As String = "D0063M0073"
    Friend Const DesDx容量比 As String = "D0063M0074"
    Friend Const AdvDx容量比 As String = "D0063M0075"
    Friend Const DesDx8or10と10超 As String = "D0063M0076"
    Friend Const AdvDx8or10と10超 As String = "D0063M0077"
    Friend Const DesDx20超台数 As String = "D0063M0078"
    Friend Const AdvDx20超台数 As String = "D0063M0079"
    Friend Const DesDx異容量 As String = "D0063M0080"
    Friend Const AdvDx異容量 As String = "D0063M0081"
    Friend Const Desトータル As String = "D0063M0082"
    Friend Const Advトータル As String = "D0063M0083"
    Friend Const DesOu台数 As String = "D0063M0084"
    Friend Const AdvOu台数 As String = "D0063M0085"
    Friend Const DesIu台数 As String = "D0063M0086"
    Friend Const AdvIu台数 As String = "D0063M0087"
    Friend Const DesIu台数未満 As String = "D0063M0524"
    Friend Const AdvIu台数未満 As String = "D0063M0525"
    Friend Const DesOu馬力 As String = "D0063M0088"
    Friend Const AdvOu馬力 As String = "D0063M0089"
    Friend Const DesOu冷房合計 As String = "D0063M0090"
    Friend Const AdvOu冷房合計 As String = "D0063M0091"
    Friend Const DesOu暖房合計 As String = "D0063M0092"
    Friend Const AdvOu暖房合計 As String = "D0063M0093"
    Friend Const DesIu冷房定格 As String = "D0063M0094"
    Friend Const AdvIu冷房定格 As String = "D0063M0095"
    Friend Const DesIu冷房補正 As String = "D0063M0096"
    Friend Const AdvIu冷房補正 As String = "D0063M0097"
    Friend Const DesIu暖房定格 As String = "D0063M0098"
    Friend Const AdvIu暖房定格 As String = "D0063M0099"
    Friend Const DesIu暖房補正 As String = "D0063M0100"
    Friend Const AdvIu暖房補正 As String = "D0063M0101"
    Friend Const DesIu容量コード As String = "D0063M0102"
    Friend Const AdvIu容量コード As String = "D0063M0103"
    Friend Const DesOu容量コード As String = "D0063M0104"
    Friend Const AdvOu容量コード As String = "D0063M0105"
    Friend Const Des容量比 As String = "D0063M0106"
    Friend Const Adv容量比 As String = "D0063M0107"
#End Region
#Region "配管長エラー"
    Friend Const Des液管総実長 As String = "D0063M0108"
    Friend Const Adv液管総実長 As String = "D0063M0109"
    Friend Const Des最遠相当長 As String = "D0063M0110"
    Friend Const Adv最遠相当長 As String = "D0063M0111"
    Friend Const Des最遠実長 As String = "D0063M0112"
    Friend Const Adv最遠実長 As String = "D0063M0113"
    Friend Const Des第一後最遠実長 As String = "D0063M0114"
    Friend Const Adv第一後最遠実長 As String = "D0063M0115"
    Friend Const Des第一後最遠相当長 As String = "D0063M0116"
    Friend Const Adv第一後最遠相当長 As String = "D0063M0117"
    Friend Const DesOu間最遠相当長 As String = "D0063M0118"
    Friend Const AdvOu間最遠相当長 As String = "D0063M0119"
    Friend Const Des主配管相当長 As String = "D0063M0120"
    Friend Const Adv主配管相当長 As String = "D0063M0121"
    Friend Const Des主配管実長 As String = "D0063M0122"
    Friend Const Adv主配管実長 As String = "D0063M0123"
    Friend Const DesIu接続実長 As String = "D0063M0124"
    Friend Const AdvIu接続実長 As String = "D0063M0125"
    Friend Const DesFS下Grp相当長 As String = "D0063M0126"
    Friend Const AdvFS下Grp相当長 As String = "D0063M0127"
    Friend Const DesFS3とIu間実長 As String = "D0063M0128"
    Friend Const AdvFS3とIu間実長 As String = "D0063M0129"
    Friend Const DesFS4とIu間実長 As String = "D0063M0130"
    Friend Const AdvFS4とIu間実長 As String = "D0063M0131"
    Friend Const DesFS4とIu間相当長 As String = "D0063M0132"
    Friend Const AdvFS4とIu間相当長 As String = "D0063M0133"
    Friend Const DesMFSとIu間実長 As String = "D0063M0134"
    Friend Const AdvMFSとIu間実長 As String = "D0063M0135"
    Friend Const DesOu接続相当長 As String = "D0063M0136"
    Friend Const AdvOu接続相当長 As String = "D0063M0137"
    Friend Const Des分岐間相当長 As String = "D0063M0138"
    Friend Const Adv分岐間相当長 As String = "D0063M0139"
#End Region
#Region "落差エラー"
    Friend Const DesOu落差Max As String = "D0063M0140"
    Friend Const AdvOu落差Max As String = "D0063M0141"
    Friend Const DesOu落差Min As String = "D0063M0142"
    Friend Const AdvOu落差Min As String = "D0063M0143"
    Friend Const DesIu落差Max As String = "D0063M0144"
    Friend Const AdvIu落差Max As String = "D0063M0145"
    Friend Const DesIu落差Min As String = "D0063M0146"
    Friend Const AdvIu落差Min As String = "D0063M0147"
    Friend Const Des内外落差H1 As String = "D0063M0148"
    Friend Const Adv内外落差H1 As String = "D0063M0149"
    Friend Const DesIu間落差H2 As String = "D0063M0150"
    Friend Const AdvIu間落差H2 As String = "D0063M0151"
    Friend Const DesOu間落差H3 As String = "D0063M0152"
    Friend Const AdvOu間落差H3 As String = "D0063M0153"
    Friend Const DesFS下Iu落差H4 As String = "D0063M0154"
    Friend Const AdvFS下Iu落差H4 As String = "D0063M0155"
#End Region
#Region "限界濃度エラー"
    Friend Const Des限界濃度 As String = "D0063M0156"
    Friend Const Adv限界濃度 As String = "D0063M0157"
    Friend Const Des追加冷媒量 As String = "D0063M0158"
    Friend Const Adv追加冷媒量 As String = "D0063M0159"
    Friend Const Des総冷媒量 As String = "D0063M0160"
    Friend Const Adv総冷媒量 As String = "D0063M0161"
#End Region
#Region "MFS一定長超エラー"
    Friend Const DesMFS4P下実長計 As String = "D0063M0162"
    Friend Const AdvMFS4P下実長計 As String = "D0063M0163"
    Friend Const DesMFS6P下実長計 As String = "D0063M0164"
    Friend Const AdvMFS6P下実長計 As String = "D0063M0165"
#End Region
#Region "PMV間落差エラー"
    Friend Const DesPMV_Iu実長Max As String = "D0063M0166"
    Friend Const AdvPMV_Iu実長Max As String = "D0063M0167"
    Friend Const DesPMV_Iu実長Min As String = "D0063M0168"
    Friend Const AdvPMV_Iu実長Min As String = "D0063M0169"
#End Region
#Region "外調機配管長エラー"
    Friend Const Des外調機_主配管実長Max As String = "D0063M0170"
    Friend Const Adv外調機_主配管実長Max As String = "D0063M0171"
    Friend Const Des外調機_主配管相当長Max As String = "D0063M0172"
    Friend Const Adv外調機_主配管相当長Max As String = "D0063M0173"
    Friend Const Des外調機_主配管実長Min As String = "D0063M0174"
    Friend Const Adv外調機_主配管実長Min As String = "D0063M0175"
    Friend Const Des外調機_主配管相当長Min As String = "D0063M0176"
    Friend Const Adv外調機_主配管相当長Min As String = "D0063M0177"
#End Region
#Region "FS下ユニットの落差エラー"
    Friend Const DesFS下のIu落差H5_H6 As String = "D0063M0178"
    Friend Const AdvFS下のIu落差H5_H6 As String = "D0063M0179"
    Friend Const DesPMV_Iu間落差 As String = "D0063M0180"
    Friend Const AdvPMV_Iu間落差 As String = "D0063M0181"
#End Region
#Region "FSグループ相当長さエラー"
    Friend Const DesFSグループ相当長Max As String = "D0063M0182"
    Friend Const AdvFSグループ相当長Max As String = "D0063M0183"
#End Region
#Region "DXKit警告エラー"
    Friend Const DesWithDx容量比 As String = "D0063M0184"
    Friend Const AdvWithDx容量比 As String = "D0063M0185"
#End Region
#Region "来年度以降警告エラー"
    Friend Const DesHWM台数 As String = "D0063M0186"
    Friend Const AdvHWM台数 As String = "D0063M0187"
    Friend Const DesHWM容量比 As String = "D0063M0188"
    Friend Const AdvHWM容量比 As String = "D0063M0189"
    Friend Const DesIU組合せ As String = "D0063M0190"
    Friend Const AdvIU組合せ As String = "D0063M0191"
    Friend Const DesHWM集中制御 As String = "D0063M0192"
    Friend Const AdvHWM集中制御 As String = "D0063M0193"
#End Region
#Region "容量比超エラー"
    Friend Const Des容量比超 As String = "D0063M0196"
    Friend Const Adv容量比超 As String = "D0063M0197"
#End Region
#Region "FS設定なしエラー"
    Friend Const DesFSなし As String = "D0063M0198"
    Friend Const AdvFSなし As String = "D0063M0199"
#End Region
#Region "MFS下流分岐エラー"
    Friend Const DesMFS下流分岐 As String = "D0063M0200"
    Friend Const AdvMFS下流分岐 As String = "D0063M0201"
#End Region
#Region "4FS下流分岐エラー"
    Friend Const Des4FS下流分岐 As String = "D0063M0202"
    Friend Const Adv4FS下流分岐 As String = "D0063M0203"
#End Region
#Region "リモコン配置エラー"
    Friend Const DesIUリモコン As String = "D0063M0212"
    Friend Const AdvIUリモコン As String = "D0063M0213"
    Friend Const DesHWM混在容量比下限 As String = "D0063M0214"
    Friend Const AdvHWM混在容量比下限 As String = "D0063M0215"
#End Region
#Region "HWM混在容量比"
    Friend Const DesHWM混在H2アラート As String = "D0063M0216"
    Friend Const AdvHWM混在H2アラート As String = "D0063M0217"
    Friend Const DesHWM混在H5アラート As String = "D0063M0218"
    Friend Const AdvHWM混在H5アラート As String = "D0063M0219"
    Friend Const DesHWM混在H2エラー As String = "D0063M0220"
    Friend Const AdvHWM混在H2エラー As String = "D0063M0221"
    Friend Const DesHWM混在H5エラー As String = "D0063M0222"
    Friend Const AdvHWM混在H5エラー As String = "D0063M0223"
#End Region
    Friend Const DesSHRMe42HP超FS3不可 As String = "D0063M0224"
    Friend Const AdvSHRMe42HP超FS3不可 As String = "D0063M0225"
    Friend Const DesMBIF組合せ不可リモコン As String = "D0063M0226"
    Friend Const AdvMBIF組合せ不可リモコン As String = "D0063M0227"
    Friend Const DesHWM間落差エラー As String = "D0063M0228"
    Friend Const AdvHWM間落差エラー As String = "D0063M0229"
    Friend Const Des4シリーズFSとDXKit As String = "D0063M0230"
    Friend Const Adv4シリーズFSとDXKit As String = "D0063M0231"
    Friend Const DesマルチFSとDXKit As String = "D0063M0232"
    Friend Const AdvマルチFSとDXKit As String = "D0063M0233"
    Friend Const Adv北米Dx8ton超と標準機 As String = "D0063M0240"
    Friend Const Adv北米Dx8ton未満と8ton超Dxか標準機 As String = "D0063M0241"
    Friend Const Des室内機最少台数 As String = "D0063M0242"
    Friend Const Adv室内機最少台数 As String = "D0063M0243"
    Friend Const DesMiNi7配管長超過 As String = "D0063M0244"
    Friend Const AdvMiNi7配管長超過 As String = "D0063M0245"
    Friend Const DesMiNi7配管長未満 As String = "D0063M0246"
    Friend Const AdvMiNi7配管長未満 As String = "D0063M0247"
    Friend Const DesFS混在接続_HWMと標準機 As String = "D0063M0250"
    Friend Const AdvFS混在接続_HWMと標準機 As String = "D0063M0251"
    Friend Const DesHWM組み合わせ不可の室内機 As String = "D0063M0252"
    Friend Const AdvHWM組み合わせ不可の室内機 As String = "D0063M0253"
    Friend Const Des最大室内ユニット数 As String = "D0063M0256"
    Friend Const Adv最大室内ユニット数 As String = "D0063M0257"
    Friend Const DesSHRMeFS3不可 As String = "D0063M0258"
    Friend Const AdvSHRMeFS3不可 As String = "D0063M0259"
    Friend Const DesLC系統内同一グループエラー As String = "D0063M0260"
    Friend Const AdvLC系統内同一グループエラー As String = "D0063M0261"
    Friend Const DesLC最短配管 As String = "D0063M0262"
    Friend Const AdvLC最短配管 As String = "D0063M0263"
    Friend Const Des分岐管間差の最大長_LC用 As String = "D0063M0264"
    Friend Const Adv分岐管間差の最大長_LC用 As String = "D0063M0265"
    Friend Const Des系統内配管曲がり回数_LC用 As String = "D0063M0266"
    Friend Const Adv系統内配管曲がり回数_LC用 As String = "D0063M0267"
    Friend Const Des省冷媒単体モデル接続エラー As String = "D0063M0271"
    Friend Const Adv省冷媒単体モデル接続エラー As String = "D0063M0272"
    Friend Const Des1stHeader室外機容量オーバー As String = "D0063M0273"
    Friend Const Adv1stHeader室外機容量オーバー As String = "D0063M0274"
    Friend Const DesHeader下流容量オーバー As String = "D0063M0275"
    Friend Const AdvHeader下流容量オーバー As String = "D0063M0276"
    Friend Const DesDx内部配管0 As String = "D0063M0277"
    Friend Const AdvDx内部配管0 As String = "D0063M0278"
    Friend Const DesIMS接続不整合 As String = "D0063M0279"
    Friend Const AdvIMS接続不整合 As String = "D0063M0280"
    Friend Const DesFLEXAIR内部配管0 As String = "D0063M0308"
    Friend Const AdvFLEXAIR内部配管0 As String = "D0063M0309"
    Friend Const DesOu定義Iu容量オーバー As String = "D0063M0281"
    Friend Const AdvOu定義Iu容量オーバー As String = "D0063M0282"
    Friend Const Des分岐間実長 As String = "D0063M0283"
    Friend Const Adv分岐間実長 As String = "D0063M0284"
    Friend Const DesFS2下流グループ As String = "D0063M0285"
    Friend Const AdvFS2下流グループ As String = "D0063M0286"
    Friend Const DesFS2とIu間実長 As String = "D0063M0287"
    Friend Const AdvFS2とIu間実長 As String = "D0063M0288"
    Friend Const Des液管総相当長 As String = "D0063M0289"
    Friend Const Adv液管総相当長 As String = "D0063M0290"
    Friend Const Des室外機渡り As String = "D0063M0300"
    Friend Const Adv室外機渡り冷暖 As String = "D0063M0301"
    Friend Const Adv室外機渡りフレックス As String = "D0063M0302"

    Friend Const Des更新用ガス管径max As String = "D0063M0291"
    Friend Const Adv更新用ガス管径max As String = "D0063M0292"
    Friend Const Des更新用ガス管径min As String = "D0063M0293"
    Friend Const Adv更新用ガス管径min As String = "D0063M0294"
    Friend Const Des更新用液管径max As String = "D0063M0295"
    Friend Const Adv更新用液管径max As String = "D0063M0296"
    Friend Const Des更新用液管径min As String = "D0063M0297"
    Friend Const Adv更新用液管径min As String = "D0063M0298"

    Friend Const DesHWM上流FS接続無 As String = "D0063M0250"
    Friend Const AdvHWM上流FS接続無 As String = "D0001M0168"
    Friend Const Des8portHeader使用不可 As String = "D0063M0305"
    Friend Const Adv8portHeader使用不可 As String = "D0063M0306"
    Friend Const DesLCCustom室内機組み合わせ As String = "D0063M0310"
    Friend Const AdvLCCustom室内機組み合わせ As String = "D0063M0311"
    Friend Const DesMiniマルチ1Fan_H1上限 As String = "D0063M0312"
    Friend Const AdvMiniマルチ1Fan_H1上限 As String = "D0063M0313"
    Friend Const Des日本カスタム異形 As String = "D0063M0314"
    Friend Const Adv日本カスタム異形 As String = "D0063M0315"
    Friend Const DesTCEUDx配管 As String = "D0063M0316"
    Friend Const AdvTCEUDx配管 As String = "D0063M0317"
    Friend Const Des手動配線分岐wrn As String = "D0063M0318"
    Friend Const Adv手動配線分岐wrn As String = "D0063M0319"
    Friend Const Des手動配線Star As String = "D0063M0320"
    Friend Const Adv手動配線Star As String = "D0063M0321"
    Friend Const Des手動配線Loop As String = "D0063M0322"
    Friend Const Adv手動配線Loop As String = "D0063M0323"
    Friend Const Des手動配線未接続 As String = "D0063M0324"
    Friend Const Adv手動配線未接続 As String = "D0063M0325"
    Friend Const Des手動配線未接続IU As String = "D0063M0326"
    Friend Const Adv手動配線未接続IU As String = "D0063M0327"
    Friend Const Adv配管総延長ワーニング As String = "D0063M0371"
    Friend Const DesFLEXAIR1混在 As String = "D0063M0372"
    Friend Const AdvFLEXAIR1混在 As String = "D0063M0373"
    Friend Const DesFLEXAIR容量比 As String = "D0063M0374"
    Friend Const AdvFLEXAIR容量比 As String = "D0063M0375"
    Friend Const Des室外機容量 As String = "D0063M0376"
    Friend Const Adv室外機容量Uオール外調 As String = "D0063M0377"
    Friend Const Adv室外機容量DxKit混在 As String = "D0063M0378"
    Friend Const Des室外機台数 As String = "D0063M0379"
    Friend Const Adv室外機台数DxKit0to10 As String = "D0063M0380"
    Friend Const Adv指定室内_容量比 As String = "D0063M0382"
    Friend Const Adv標準室内_容量比 As String = "D0063M0383"

    Friend Const Des手動電源配線不正接続 As String = "D0063M0385"
    Friend Const Adv手動電源配線不正接続 As String = "D0063M0325"

    Friend Const DesMFS4P下実長計_Useries As String = "D0063M0393"
    Friend Const AdvMFS4P下実長計_Useries As String = "D0063M0394"
    Friend Const DesMFS8P下実長計_Useries As String = "D0063M0395"
    Friend Const AdvMFS8P下実長計_Useries As String = "D0063M0396"
    Friend Const DesMFS12P下実長計_Useries As String = "D0063M0397"
    Friend Const AdvMFS12P下実長計_Useries As String = "D0063M0398"

    Friend Const AdvHWM容量超過 As String = "D0063M0399"

    Friend Const Adv下流容量汎用 As String = "D0063M0400"
    Friend Const Des下流容量汎用 As String = "D0063M0401"
    Friend Const Des機器組合せ汎用 As String = "D0063M0402"
    Friend Const Adv機器組合せ汎用 As String = "D0063M0311"

    Friend Const Desスマカセ2台超 As String = "D0063M0403"
    Friend Const Advスマカセ2台超 As String = "D0063M0404"

    Friend Const AdvDxKitUTypeDx10HP下標準10HP超 As String = "D0063M0406"
    Friend Const AdvDxKitUTypeDx10HPから16HP標準 As String = "D0063M0407"
    Friend Const AdvDxKitUTypeDx16HP上標準10HP超 As String = "D0063M0408"
    Friend Const AdvDxKitUTypeDx標準混在TFタイプ As String = "D0063M0409"
    Friend Const AdvDxKitUTypeDx標準混在0_10V As String = "D0063M0410"
    Friend Const AdvDxKitUTypeDx16HP上標準合計10HP超 As String = "D0063M0411"
    Friend Const AdvDxKitUTypeDxノーマルサイズ違い混在 As String = "D0063M0412"
    Friend Const AdvDxKitUTypeDxバルブタイプ違い混在 As String = "D0063M0438"
    Friend Const AdvDxKitUTypeDx201バルブと標準混在 As String = "D0063M0439"
    Friend Const DesFSUとIu間実長 As String = "D0063M0413"
    Friend Const AdvFSUとIu間実長 As String = "D0063M0414"

    Friend Const DesMFS_1portの最長_4 As String = "D0063M0431"
    Friend Const DesMFS_1portの最長_8or12 As String = "D0063M0432"
    Friend Const AdvMFS_1portの最長 As String = "D0063M0433"
    Friend Const DesMFS_1portの最短 As String = "D0063M0434"
    Friend Const AdvMFS_1portの最短 As String = "D0063M0435"

    Friend Const DesR32室 As String = "D0063M0415"
    Friend Const AdvR32室未入力 As String = "D0063M0416"
    Friend Const AdvR32室面積未入力 As String = "D0063M0417"
    Friend Const AdvR32室面積または体積未入力 As String = "D0063M0498"
    Friend Const AdvR32室内機未設定 As String = "D0063M0418"
    Friend Const DesR32設置不可 As String = "D0063M0419"
    Friend Const AdvR32設置不可 As String = "D0063M0420"
    Friend Const DesR32判定Aエラー As String = "D0063M0421"
    Friend Const AdvR32判定Aエラー As String = "D0063M0422"
    Friend Const DesR32判定Bエラー As String = "D0063M0423"
    Friend Const AdvR32判定Bエラー As String = "D0063M0424"

    Friend Const DesR32LeakDetector未設置 As String = "D0063M0425"
    Friend Const DesR32ShutoffValve未設置 As String = "D0063M0426"
    Friend Const DesR32配管長エラー As String = "D0063M0427"
    Friend Const AdvR32配管長エラー As String = "D0063M0428"
    Friend Const AdvR32配管長エラー2 As String = "D0063M0429"
    Friend Const DesR32バッテリーなし As String = "D0063M0436"
    Friend Const AdvR32バッテリーなし As String = "D0063M0437"


    Friend Const Des設置なし As String = "D0063M0478"

    Friend Const AdvIDUのLDIFバッテリーなし As String = "D0063M0479"
    Friend Const AdvLDIFのバッテリーなし As String = "D0063M0480"
    Friend Const AdvFSSVのLDIFバッテリーなし As String = "D0063M0483"
    Friend Const AdvFSSVのLDIFなし As String = "D0063M0489"

    Friend Const Des馬力容量比 As String = "D0001F1451"
    Friend Const Desランク容量比 As String = "D0001F1452"
    Friend Const Des馬力_ランク容量比未満 As String = "D0063M0451"
    Friend Const Des馬力_ランク容量比超過 As String = "D0063M0452"
    Friend Const Adv馬力_容量比未満 As String = "D0063M0453"
    Friend Const Adv馬力_容量比超過 As String = "D0063M0454"
    Friend Const Advランク_容量未満 As String = "D0063M0455"
    Friend Const Advランク_容量超過 As String = "D0063M0456"
    Friend Const Des圧損値超過 As String = "D0063M0457"
    Friend Const Adv圧損値超過 As String = "D0063M0458"

    Friend Const AdvIu冷房要求範囲 As String = "D0063M0477"

    Friend Const Adv液管総実長_Max As String = "D0063M0517"
    Friend Const Adv液管総実長_Min As String = "D0063M0518"
    Friend Const Adv最遠実長_Max As String = "D0063M0519"
    Friend Const Adv最遠実長_Min As String = "D0063M0520"
    Friend Const DesUFAI室外機間落差_OU上 As String = "D0063M0521"
    Friend Const DesUFAI室外機間落差_OU下 As String = "D0063M0522"
    Friend Const AdvUFAI室外機間落差 As String = "D0063M0523"

End Class
