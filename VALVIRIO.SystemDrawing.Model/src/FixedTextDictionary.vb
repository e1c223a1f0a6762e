' Resolves a fixed catalog of integer text keys to display strings taken from the
' MultiLanguageUtility resources. Each FixedText_DictionaryItem holds one key from the keys enum.
' The shared Load fills a caller's sorted dictionary with one item per enum member, and each item
' resolves its own text the first time Text is called. Resolution has two stages: getTextId picks
' a resource id from a large Select Case table, then getTextIdByEuro may replace that id for a few
' keys before ResourceUtility turns it into a string. The other getTextIdBy routines hold
' alternative override tables of the same shape, and a key with no id in either stage yields empty
' text.
Imports MultiLanguageUtility
''' <summary>
''' One entry of the fixed-text dictionary: a key set by the constructor plus a per-instance cache
''' of its localized string. Instances are independent, so two items created for the same key each
''' do their own lookup and keep their own cached copy.
''' </summary>
Public Class FixedText_DictionaryItem
    ''' <summary>
    ''' The enum value this item stands for, stored as a plain Integer so getTextId can compare it
    ''' against keys constants in Select Case. The initializer of 0 matches no member and is always
    ''' overwritten by the constructor. Because the field is Protected, a subclass can still change
    ''' it, but text already cached in _text would not follow such a change.
    ''' </summary>
    Protected _key As Integer = 0
    ''' <summary>
    ''' Cache of the resolved string. Empty means not yet resolved, and Text cannot tell that apart
    ''' from a lookup that came back empty, so such keys are looked up again on every call. Nothing
    ''' in this class clears the field once it holds text.
    ''' </summary>
    Private _text As String = ""

    ''' <summary>
    ''' Every text the dictionary can serve. Each name's six digits are the value zero-padded, e.g.
    ''' key010001 = 10001 and key150001 = 150001, and all values fit the default Integer underlying
    ''' type. To add a text, add a member here so Load creates its item, and a Case in getTextId, or
    ''' its text stays empty. Two members with one value would make Load add that value twice and
    ''' throw. A few names start with a capital K, which Visual Basic ignores when resolving
    ''' keys.xxx references.
    ''' </summary>
    Enum keys
        ''' <summary>
        ''' Of 10001 to 10051 (10002 and 10008 to 10011 are absent), getTextId has no Case for 10020
        ''' to 10025, 10027 to 10029, 10033, 10048, 10050 and 10051. getTextIdByEuro then supplies
        ''' ids for 10028 and 10048 and swaps those of 10018 and 10038, so the rest of that list
        ''' resolves to empty text.
        ''' </summary>
        key010001 = 10001
        key010003 = 10003
        key010004 = 10004
        key010005 = 10005
        key010006 = 10006
        key010007 = 10007
        key010012 = 10012
        key010013 = 10013
        key010014 = 10014
        key010015 = 10015
        key010016 = 10016
        key010017 = 10017
        key010018 = 10018
        key010019 = 10019
        key010020 = 10020
        key010021 = 10021
        key010022 = 10022
        key010023 = 10023
        key010024 = 10024
        key010025 = 10025
        key010026 = 10026
        key010027 = 10027
        key010028 = 10028
        key010029 = 10029
        key010030 = 10030
        key010031 = 10031
        key010032 = 10032
        key010033 = 10033
        key010034 = 10034
        key010035 = 10035
        key010036 = 10036
        key010037 = 10037
        key010038 = 10038
        key010039 = 10039
        key010040 = 10040
        key010041 = 10041
        key010042 = 10042
        key010043 = 10043
        key010044 = 10044
        key010045 = 10045
        key010046 = 10046
        key010047 = 10047
        key010048 = 10048
        key010049 = 10049
        key010050 = 10050
        key010051 = 10051
        ''' <summary>
        ''' 10100 to 10112 all have a Case in getTextId. 10109 maps to the same resource id as 10045
        ''' and 10047, so all three show the same text.
        ''' </summary>
        key010100 = 10100
        key010101 = 10101
        key010102 = 10102
        key010103 = 10103
        key010104 = 10104
        key010105 = 10105
        key010106 = 10106
        key010107 = 10107
        key010108 = 10108
        key010109 = 10109
        key010110 = 10110
        key010111 = 10111
        key010112 = 10112
        ''' <summary>
        ''' 11001 to 11020 are all mapped in getTextId, and 11019 is the only one of them whose id
        ''' getTextIdByEuro replaces.
        ''' </summary>
        key011001 = 11001
        key011002 = 11002
        key011003 = 11003
        key011004 = 11004
        key011005 = 11005
        key011006 = 11006
        key011007 = 11007
        key011008 = 11008
        key011009 = 11009
        key011010 = 11010
        key011011 = 11011
        key011012 = 11012
        key011013 = 11013
        key011014 = 11014
        key011015 = 11015
        key011016 = 11016
        key011017 = 11017
        key011018 = 11018
        key011019 = 11019
        key011020 = 11020
        ''' <summary>
        ''' 12001 to 12003 and 13000 each map to a single id in getTextId, with no later override.
        ''' </summary>
        key012001 = 12001
        key012002 = 12002
        key012003 = 12003
        key013000 = 13000
        ''' <summary>
        ''' Of 20001 to 20061, getTextId has no Case for 20029 to 20033, 20035 or 20043 to 20045,
        ''' and getTextIdByEuro adds none of them, so their items return empty text. 20002 and 20004
        ''' share their ids with 22016 and 21023.
        ''' </summary>
        key020001 = 20001
        key020002 = 20002
        key020003 = 20003
        key020004 = 20004
        key020005 = 20005
        key020006 = 20006
        key020007 = 20007
        key020008 = 20008
        key020009 = 20009
        key020010 = 20010
        key020011 = 20011
        key020012 = 20012
        key020013 = 20013
        key020014 = 20014
        key020015 = 20015
        key020016 = 20016
        key020017 = 20017
        key020018 = 20018
        key020019 = 20019
        key020020 = 20020
        key020021 = 20021
        key020022 = 20022
        key020023 = 20023
        key020024 = 20024
        key020025 = 20025
        key020026 = 20026
        key020027 = 20027
        key020028 = 20028
        key020029 = 20029
        key020030 = 20030
        key020031 = 20031
        key020032 = 20032
        key020033 = 20033
        ''' <summary>
        ''' The capital K is harmless. getTextId names this member keys.Key020034 and getTextIdByJP
        ''' names it keys.key020034, and both bind to this one member because Visual Basic
        ''' identifiers are case-insensitive.
        ''' </summary>
        Key020034 = 20034
        key020035 = 20035
        key020036 = 20036
        key020037 = 20037
        key020038 = 20038
        key020039 = 20039
        key020040 = 20040
        key020041 = 20041
        key020042 = 20042
        key020043 = 20043
        key020044 = 20044
        key020045 = 20045
        key020046 = 20046
        key020047 = 20047
        key020048 = 20048
        key020049 = 20049
        key020050 = 20050
        key020051 = 20051
        key020052 = 20052
        key020053 = 20053
        key020054 = 20054
        key020055 = 20055
        key020056 = 20056
        key020057 = 20057
        key020058 = 20058
        key020059 = 20059
        key020060 = 20060
        key020061 = 20061
        ''' <summary>
        ''' 21001 to 21023 are all mapped. 21001 to 21012 use exactly the same twelve resource ids
        ''' as 22001 to 22012, in the same order, so editing one of those resource strings changes
        ''' both groups.
        ''' </summary>
        key021001 = 21001
        key021002 = 21002
        key021003 = 21003
        key021004 = 21004
        key021005 = 21005
        key021006 = 21006
        key021007 = 21007
        key021008 = 21008
        key021009 = 21009
        key021010 = 21010
        key021011 = 21011
        key021012 = 21012
        key021013 = 21013
        key021014 = 21014
        key021015 = 21015
        key021016 = 21016
        key021017 = 21017
        key021018 = 21018
        key021019 = 21019
        key021020 = 21020
        key021021 = 21021
        key021022 = 21022
        key021023 = 21023
        ''' <summary>
        ''' 22001 to 22016 are all mapped. Besides the twelve ids shared with the 21000 group, 22016
        ''' reuses the id of 20002.
        ''' </summary>
        key022001 = 22001
        key022002 = 22002
        key022003 = 22003
        key022004 = 22004
        key022005 = 22005
        key022006 = 22006
        key022007 = 22007
        key022008 = 22008
        key022009 = 22009
        key022010 = 22010
        key022011 = 22011
        key022012 = 22012
        key022013 = 22013
        key022014 = 22014
        key022015 = 22015
        key022016 = 22016
        ''' <summary>
        ''' 25001, 25002 and 26001 are mapped. 25003 has no Case in getTextId or getTextIdByEuro and
        ''' returns empty text.
        ''' </summary>
        key025001 = 25001
        key025002 = 25002
        key025003 = 25003
        key026001 = 26001
        ''' <summary>
        ''' These members are declared between 26001 and 30001 although their values are larger.
        ''' Declaration order has no effect: Enum.GetValues returns the values sorted by magnitude,
        ''' and the SortedDictionary filled by Load orders by key in any case.
        ''' </summary>
        key150001 = 150001
        key150002 = 150002
        key150003 = 150003
        key150004 = 150004
        key150005 = 150005
        key150006 = 150006
        key150007 = 150007
        key150008 = 150008
        key150009 = 150009
        key150010 = 150010
        key150011 = 150011
        key150012 = 150012
        key150013 = 150013
        key150014 = 150014
        key150015 = 150015
        key150016 = 150016
        key150017 = 150017
        ''' <summary>
        ''' 30001 to 30017 are all mapped, and 30015 to 30017 share their ids with 50512 to 50514.
        ''' </summary>
        key030001 = 30001
        key030002 = 30002
        key030003 = 30003
        key030004 = 30004
        key030005 = 30005
        key030006 = 30006
        key030007 = 30007
        key030008 = 30008
        key030009 = 30009
        key030010 = 30010
        key030011 = 30011
        key030012 = 30012
        key030013 = 30013
        key030014 = 30014
        key030015 = 30015
        key030016 = 30016
        key030017 = 30017
        ''' <summary>
        ''' 35001 to 35004 each have their own id in getTextId, with no override.
        ''' </summary>
        key035001 = 35001
        key035002 = 35002
        key035003 = 35003
        key035004 = 35004
        ''' <summary>
        ''' 36001 to 36003 each have their own id in getTextId, and getTextIdByEuro leaves them
        ''' alone.
        ''' </summary>
        key036001 = 36001
        key036002 = 36002
        key036003 = 36003
        ''' <summary>
        ''' 40001 to 40093 are all mapped one to one in getTextId. The ids are written out per key,
        ''' so inserting a key in the middle means writing its own Case rather than shifting the
        ''' others.
        ''' </summary>
        key040001 = 40001
        key040002 = 40002
        key040003 = 40003
        key040004 = 40004
        key040005 = 40005
        key040006 = 40006
        key040007 = 40007
        key040008 = 40008
        key040009 = 40009
        key040010 = 40010
        key040011 = 40011
        key040012 = 40012
        key040013 = 40013
        key040014 = 40014
        key040015 = 40015
        key040016 = 40016
        key040017 = 40017
        key040018 = 40018
        key040019 = 40019
        key040020 = 40020
        key040021 = 40021
        key040022 = 40022
        key040023 = 40023
        key040024 = 40024
        key040025 = 40025
        key040026 = 40026
        key040027 = 40027
        key040028 = 40028
        key040029 = 40029
        key040030 = 40030
        key040031 = 40031
        key040032 = 40032
        key040033 = 40033
        key040034 = 40034
        key040035 = 40035
        key040036 = 40036
        key040037 = 40037
        key040038 = 40038
        key040039 = 40039
        key040040 = 40040
        key040041 = 40041
        key040042 = 40042
        key040043 = 40043
        key040044 = 40044
        key040045 = 40045
        key040046 = 40046
        key040047 = 40047
        key040048 = 40048
        key040049 = 40049
        key040050 = 40050
        key040051 = 40051
        key040052 = 40052
        key040053 = 40053
        key040054 = 40054
        key040055 = 40055
        key040056 = 40056
        key040057 = 40057
        key040058 = 40058
        key040059 = 40059
        key040060 = 40060
        key040061 = 40061
        key040062 = 40062
        key040063 = 40063
        key040064 = 40064
        key040065 = 40065
        key040066 = 40066
        key040067 = 40067
        key040068 = 40068
        key040069 = 40069
        key040070 = 40070
        key040071 = 40071
        key040072 = 40072
        key040073 = 40073
        key040074 = 40074
        key040075 = 40075
        key040076 = 40076
        key040077 = 40077
        key040078 = 40078
        key040079 = 40079
        key040080 = 40080
        key040081 = 40081
        key040082 = 40082
        key040083 = 40083
        key040084 = 40084
        key040085 = 40085
        key040086 = 40086
        key040087 = 40087
        key040088 = 40088
        key040089 = 40089
        key040090 = 40090
        key040091 = 40091
        key040092 = 40092
        key040093 = 40093
        ''' <summary>
        ''' 40102 is absent. 40104 is the only member of this group with an override:
        ''' getTextIdByEuro replaces its id from getTextId.
        ''' </summary>
        key040101 = 40101
        key040103 = 40103
        key040104 = 40104
        key040105 = 40105
        key040106 = 40106
        ''' <summary>
        ''' 40131 to 40134 map to four consecutive ids, with no override.
        ''' </summary>
        key040131 = 40131
        key040132 = 40132
        key040133 = 40133
        key040134 = 40134
        ''' <summary>
        ''' In getTextId, 40201 to 40208 are mapped after the 90001 case. Their position among the
        ''' Case clauses does not matter because no constant is tested twice.
        ''' </summary>
        key040201 = 40201
        key040202 = 40202
        key040203 = 40203
        key040204 = 40204
        key040205 = 40205
        key040206 = 40206
        key040207 = 40207
        key040208 = 40208
        ''' <summary>
        ''' 50001 to 50014 are mapped, and getTextIdByEuro replaces the id of 50013.
        ''' </summary>
        key050001 = 50001
        key050002 = 50002
        key050003 = 50003
        key050004 = 50004
        key050005 = 50005
        key050006 = 50006
        key050007 = 50007
        key050008 = 50008
        key050009 = 50009
        key050010 = 50010
        key050011 = 50011
        key050012 = 50012
        key050013 = 50013
        key050014 = 50014
        ''' <summary>
        ''' 50200 to 50230 are all mapped, with no override.
        ''' </summary>
        key050200 = 50200
        key050201 = 50201
        key050202 = 50202
        key050203 = 50203
        key050204 = 50204
        key050205 = 50205
        key050206 = 50206
        key050207 = 50207
        key050208 = 50208
        key050209 = 50209
        key050210 = 50210
        key050211 = 50211
        key050212 = 50212
        key050213 = 50213
        key050214 = 50214
        key050215 = 50215
        key050216 = 50216
        key050217 = 50217
        key050218 = 50218
        key050219 = 50219
        key050220 = 50220
        key050221 = 50221
        key050222 = 50222
        key050223 = 50223
        key050224 = 50224
        key050225 = 50225
        key050226 = 50226
        key050227 = 50227
        key050228 = 50228
        key050229 = 50229
        key050230 = 50230
        ''' <summary>
        ''' 50301 has a single id and no override.
        ''' </summary>
        key050301 = 50301
        ''' <summary>
        ''' This is the largest gap in the table. Of 50401 to 50530, getTextId maps 50401 to 50424
        ''' and 50483 to 50514 except 50499 and 50500. So 50425 to 50482, 50499, 50500 and 50515 to
        ''' 50530 return empty text. getTextIdByEuro only swaps the ids of 50423 and 50486 in this
        ''' range.
        ''' </summary>
        key050401 = 50401
        key050402 = 50402
        key050403 = 50403
        key050404 = 50404
        key050405 = 50405
        key050406 = 50406
        key050407 = 50407
        key050408 = 50408
        key050409 = 50409
        key050410 = 50410
        key050411 = 50411
        key050412 = 50412
        key050413 = 50413
        key050414 = 50414
        key050415 = 50415
        key050416 = 50416
        key050417 = 50417
        key050418 = 50418
        key050419 = 50419
        key050420 = 50420
        key050421 = 50421
        key050422 = 50422
        key050423 = 50423
        key050424 = 50424
        key050425 = 50425
        key050426 = 50426
        key050427 = 50427
        key050428 = 50428
        key050429 = 50429
        key050430 = 50430
        key050431 = 50431
        key050432 = 50432
        key050433 = 50433
        key050434 = 50434
        key050435 = 50435
        key050436 = 50436
        key050437 = 50437
        key050438 = 50438
        key050439 = 50439
        key050440 = 50440
        key050441 = 50441
        key050442 = 50442
        key050443 = 50443
        key050444 = 50444
        key050445 = 50445
        key050446 = 50446
        key050447 = 50447
        key050448 = 50448
        key050449 = 50449
        key050450 = 50450
        key050451 = 50451
        key050452 = 50452
        key050453 = 50453
        key050454 = 50454
        key050455 = 50455
        key050456 = 50456
        key050457 = 50457
        key050458 = 50458
        key050459 = 50459
        key050460 = 50460
        key050461 = 50461
        key050462 = 50462
        key050463 = 50463
        key050464 = 50464
        key050465 = 50465
        key050466 = 50466
        key050467 = 50467
        key050468 = 50468
        key050469 = 50469
        key050470 = 50470
        key050471 = 50471
        key050472 = 50472
        key050473 = 50473
        key050474 = 50474
        key050475 = 50475
        key050476 = 50476
        key050477 = 50477
        key050478 = 50478
        key050479 = 50479
        key050480 = 50480
        key050481 = 50481
        key050482 = 50482
        key050483 = 50483
        key050484 = 50484
        key050485 = 50485
        key050486 = 50486
        key050487 = 50487
        key050488 = 50488
        key050489 = 50489
        key050490 = 50490
        key050491 = 50491
        key050492 = 50492
        key050493 = 50493
        key050494 = 50494
        key050495 = 50495
        key050496 = 50496
        key050497 = 50497
        key050498 = 50498
        key050499 = 50499
        key050500 = 50500
        key050501 = 50501
        key050502 = 50502
        key050503 = 50503
        key050504 = 50504
        key050505 = 50505
        key050506 = 50506
        key050507 = 50507
        key050508 = 50508
        key050509 = 50509
        key050510 = 50510
        key050511 = 50511
        key050512 = 50512
        key050513 = 50513
        key050514 = 50514
        key050515 = 50515
        key050516 = 50516
        key050517 = 50517
        key050518 = 50518
        key050519 = 50519
        key050520 = 50520
        key050521 = 50521
        key050522 = 50522
        key050523 = 50523
        key050524 = 50524
        key050525 = 50525
        key050526 = 50526
        key050527 = 50527
        key050528 = 50528
        key050529 = 50529
        key050530 = 50530
        ''' <summary>
        ''' 50601 to 50604 are mapped, and 50604 uses the same id as 140020.
        ''' </summary>
        key050601 = 50601
        key050602 = 50602
        key050603 = 50603
        key050604 = 50604
        ''' <summary>
        ''' 50701 to 50707 are mapped, and getTextIdByEuro replaces the id of 50705.
        ''' </summary>
        key050701 = 50701
        key050702 = 50702
        key050703 = 50703
        key050704 = 50704
        key050705 = 50705
        key050706 = 50706
        key050707 = 50707
        ''' <summary>
        ''' 50801 to 50805 are mapped, with no override.
        ''' </summary>
        key050801 = 50801
        key050802 = 50802
        key050803 = 50803
        key050804 = 50804
        key050805 = 50805
        ''' <summary>
        ''' 50901 and 51001 resolve to the same resource id and so to the same text. 52001 has its
        ''' own id.
        ''' </summary>
        key050901 = 50901
        key051001 = 51001
        key052001 = 52001
        ''' <summary>
        ''' 60000 to 60010 each have their own id.
        ''' </summary>
        key060000 = 60000
        key060001 = 60001
        key060002 = 60002
        key060003 = 60003
        key060004 = 60004
        key060005 = 60005
        key060006 = 60006
        key060007 = 60007
        key060008 = 60008
        key060009 = 60009
        key060010 = 60010
        ''' <summary>
        ''' 70000 to 70061 are all mapped, with no override.
        ''' </summary>
        key070000 = 70000
        key070001 = 70001
        key070002 = 70002
        key070003 = 70003
        key070004 = 70004
        key070005 = 70005
        key070006 = 70006
        key070007 = 70007
        key070008 = 70008
        key070009 = 70009
        key070010 = 70010
        key070011 = 70011
        key070012 = 70012
        key070013 = 70013
        key070014 = 70014
        key070015 = 70015
        key070016 = 70016
        key070017 = 70017
        key070018 = 70018
        key070019 = 70019
        key070020 = 70020
        key070021 = 70021
        key070022 = 70022
        key070023 = 70023
        key070024 = 70024
        key070025 = 70025
        key070026 = 70026
        key070027 = 70027
        key070028 = 70028
        key070029 = 70029
        key070030 = 70030
        key070031 = 70031
        key070032 = 70032
        key070033 = 70033
        key070034 = 70034
        key070035 = 70035
        key070036 = 70036
        key070037 = 70037
        key070038 = 70038
        key070039 = 70039
        key070040 = 70040
        key070041 = 70041
        key070042 = 70042
        key070043 = 70043
        key070044 = 70044
        key070045 = 70045
        key070046 = 70046
        key070047 = 70047
        key070048 = 70048
        key070049 = 70049
        key070050 = 70050
        key070051 = 70051
        key070052 = 70052
        key070053 = 70053
        key070054 = 70054
        key070055 = 70055
        key070056 = 70056
        key070057 = 70057
        key070058 = 70058
        key070059 = 70059
        key070060 = 70060
        key070061 = 70061
        ''' <summary>
        ''' 71000 to 71015 are mapped, and getTextIdByEuro replaces the id of 71008.
        ''' </summary>
        key071000 = 71000
        key071001 = 71001
        key071002 = 71002
        key071003 = 71003
        key071004 = 71004
        key071005 = 71005
        key071006 = 71006
        key071007 = 71007
        key071008 = 71008
        key071009 = 71009
        key071010 = 71010
        key071011 = 71011
        key071012 = 71012
        key071013 = 71013
        key071014 = 71014
        key071015 = 71015
        ''' <summary>
        ''' 90001 has its Case placed among the 40000 keys in getTextId. That is harmless, since
        ''' Select Case order only matters for repeated constants.
        ''' </summary>
        key090001 = 90001
        ''' <summary>
        ''' 100001 to 100015 are all mapped, with no override.
        ''' </summary>
        key100001 = 100001
        key100002 = 100002
        key100003 = 100003
        key100004 = 100004
        key100005 = 100005
        key100006 = 100006
        key100007 = 100007
        key100008 = 100008
        key100009 = 100009
        key100010 = 100010
        key100011 = 100011
        key100012 = 100012
        key100013 = 100013
        key100014 = 100014
        key100015 = 100015
        ''' <summary>
        ''' 110001 to 110022 are all mapped, and getTextIdByEuro replaces the id of 110019.
        ''' Key110017 to Key110020 differ from their neighbours only in case, which Visual Basic
        ''' ignores, so a reference such as keys.Key110008 elsewhere still binds to key110008.
        ''' </summary>
        key110001 = 110001
        key110002 = 110002
        key110003 = 110003
        key110004 = 110004
        key110005 = 110005
        key110006 = 110006
        key110007 = 110007
        key110008 = 110008
        key110009 = 110009
        key110010 = 110010
        key110011 = 110011
        key110012 = 110012
        key110013 = 110013
        key110014 = 110014
        key110015 = 110015
        key110016 = 110016
        Key110017 = 110017
        Key110018 = 110018
        Key110019 = 110019
        Key110020 = 110020
        key110021 = 110021
        key110022 = 110022
        ''' <summary>
        ''' 120001 to 120028 are all mapped, and 120018 shares its id with 140019.
        ''' </summary>
        key120001 = 120001
        key120002 = 120002
        key120003 = 120003
        key120004 = 120004
        key120005 = 120005
        key120006 = 120006
        key120007 = 120007
        key120008 = 120008
        key120009 = 120009
        key120010 = 120010
        key120011 = 120011
        key120012 = 120012
        key120013 = 120013
        key120014 = 120014
        key120015 = 120015
        key120016 = 120016
        key120017 = 120017
        key120018 = 120018
        key120019 = 120019
        key120020 = 120020
        key120021 = 120021
        key120022 = 120022
        key120023 = 120023
        key120024 = 120024
        key120025 = 120025
        key120026 = 120026
        key120027 = 120027
        key120028 = 120028
        ''' <summary>
        ''' 130001 is mapped to a single id.
        ''' </summary>
        key130001 = 130001
        ''' <summary>
        ''' 140001 to 140020 are all mapped, and 140020 shares its id with 50604.
        ''' </summary>
        key140001 = 140001
        key140002 = 140002
        key140003 = 140003
        key140004 = 140004
        key140005 = 140005
        key140006 = 140006
        key140007 = 140007
        key140008 = 140008
        key140009 = 140009
        key140010 = 140010
        key140011 = 140011
        key140012 = 140012
        key140013 = 140013
        key140014 = 140014
        key140015 = 140015
        key140016 = 140016
        key140017 = 140017
        key140018 = 140018
        key140019 = 140019
        key140020 = 140020
    End Enum

    ''' <summary>
    ''' Fills dict with one unresolved item for every keys member, keyed by the member's integer
    ''' value, so callers can find an item by number and then call Text. dict must be an existing
    ''' dictionary that holds none of these keys. Add throws ArgumentException on a duplicate key,
    ''' so calling Load twice on the same dictionary fails on the first member.
    ''' </summary>
    Public Shared Sub Load(ByRef dict As SortedDictionary(Of Integer, FixedText_DictionaryItem))
        ' Enum.GetValues returns one element per member, sorted by value, so items are added from
        ' 10001 up to 150017. The loop variable is typed as keys and widens to Integer when passed
        ' to Add and to the constructor.
        For Each Priority As keys In [Enum].GetValues(GetType(keys))
            ' Each item starts with empty text, and no resource lookup happens here. Load
            ' therefore stays cheap, and a missing resource only shows when Text is first called
            ' for that key.
            dict.Add(Priority, New FixedText_DictionaryItem(Priority))
        Next
    End Sub

    ''' <summary>
    ''' Accepts any Integer, not only keys members. A value with no Case in getTextId simply yields
    ''' empty text.
    ''' </summary>
    Public Sub New(ByVal key As Integer)
        _key = key
        ' Marks the item as unresolved, so the first Text call performs the lookup.
        _text = String.Empty
    End Sub

    ''' <summary>
    ''' The number the item was created with, e.g. 10001 for keys.key010001. Load uses the same
    ''' number as the dictionary key.
    ''' </summary>
    Public ReadOnly Property Key() As Integer
        Get
            Return _key
        End Get
    End Property

    ''' <summary>
    ''' Returns the item's localized string, resolving it on first use. A cached non-empty value is
    ''' returned directly; otherwise getTextId computes a resource id and ResourceUtility turns it
    ''' into text, which is kept. Example: for 10018 the first call gets D0001F0636 from the table,
    ''' getTextIdByEuro replaces it with D0001F1219, and that string is cached. For 10020 no id is
    ''' found, so empty text comes back and the whole resolution repeats on each call.
    ''' </summary>
    Public Function Text(lang As GlobalModule.LanguageKeys) As String

        ' This is the fast path: once a lookup has produced text, later calls for this item never
        ' reach getTextId or ResourceUtility again.
        If Not String.IsNullOrEmpty(_text) Then
            Return _text
        Else
            ' Recomputed on every miss. getTextId reads _key only and changes nothing on the item.
            Dim textId As String = getTextId()
            ' Keys with no id skip the lookup entirely, leaving _text as it was.
            If Not String.IsNullOrEmpty(textId) Then
                ' Whatever GetString returns is stored. If that value is empty, the IsNullOrEmpty
                ' check above fails again on the next call and the lookup is retried.
                _text = ResourceUtility.GetInstance.GetString(textId)
            End If
            ' Returns the value just stored, or the unchanged empty value when no id exists for
            ' the key.
            Return _text
        End If

    End Function

    ''' <summary>
    ''' Maps _key to a resource id in two steps. The Select Case below gives the base id, then
    ''' getTextIdByEuro may overwrite it for the keys it lists. Returns empty when neither step
    ''' knows the key.
    ''' </summary>
    Private Function getTextId() As String
        ' Stays empty for any key without a Case, which Text treats as no text available.
        Dim id As String = String.Empty

        ' _key is an Integer compared against enum constants. Each constant appears once in this
        ' Select, so Case order is free and exactly one branch runs, or none.
        Select Case _key
            Case keys.key010001 : id = "D0001F0625"
            Case keys.key010003 : id = "D0001F0626"
            Case keys.key010004 : id = "D0001F0627"
            Case keys.key010005 : id = "D0001F0628"
            Case keys.key010006 : id = "D0001F0629"
            Case keys.key010007 : id = "D0001F1319"
            Case keys.key010012 : id = "D0001F0630"
            Case keys.key010013 : id = "D0001F0631"
            Case keys.key010014 : id = "D0001F0632"
            Case keys.key010015 : id = "D0001F0633"
            Case keys.key010016 : id = "D0001F0634"
            Case keys.key010017 : id = "D0001F0635"
            Case keys.key010018 : id = "D0001F0636"
            Case keys.key010019 : id = "D0001F0637"
            Case keys.key010026 : id = "D0001F1182"
            Case keys.key010030 : id = "D0001F1226"
            Case keys.key010031 : id = "D0001F1019"
            Case keys.key010032 : id = "D0001F1241"
            Case keys.key010034 : id = "D0001F1285"
            Case keys.key010035 : id = "D0001F1345"
            Case keys.key010036 : id = "D0001F1346"
            Case keys.key010037 : id = "D0001F1354"
            Case keys.key010038 : id = "D0001F1588"
            Case keys.key010039 : id = "D0001F1447"
            Case keys.key010040 : id = "D0001F1448"
            Case keys.key010041 : id = "D0001F1449"
            Case keys.key010042 : id = "D0001F1444"
            Case keys.key010043 : id = "D0001F1445"
            Case keys.key010044 : id = "D0001F1455"
            Case keys.key010045 : id = "D0001F1472"
            Case keys.key010046 : id = "D0001F1473"
            ' Same id as 10045 and, further down, 10109, so three keys share one text.
            Case keys.key010047 : id = "D0001F1472"
            Case keys.key010049 : id = "D0001F1564"

            Case keys.key010100 : id = "D0001F1219"
            Case keys.key010101 : id = "D0001F1513"
            Case keys.key010102 : id = "D0001F1514"
            Case keys.key010103 : id = "D0001F1515"
            Case keys.key010104 : id = "D0001F1516"
            Case keys.key010105 : id = "D0001F1517"
            Case keys.key010106 : id = "D0001F1518"
            Case keys.key010107 : id = "D0001F1519"
            Case keys.key010108 : id = "D0001F1520"
            Case keys.key010109 : id = "D0001F1472"
            Case keys.key010110 : id = "D0001F1522"
            Case keys.key010111 : id = "D0001F1581"
            Case keys.key010112 : id = "D0001F1582"
            Case keys.key011001 : id = "D0001F0638"
            Case keys.key011002 : id = "D0001F0639"
            Case keys.key011003 : id = "D0001F0640"
            Case keys.key011004 : id = "D0001F0641"
            Case keys.key011005 : id = "D0001F0642"
            Case keys.key011006 : id = "D0001F0643"
            Case keys.key011007 : id = "D0001F0644"
            Case keys.key011008 : id = "D0001F1200"
            Case keys.key011009 : id = "D0001F1201"
            Case keys.key011010 : id = "D0001F1202"
            Case keys.key011011 : id = "D0001F1203"
            Case keys.key011012 : id = "D0001F1204"
            Case keys.key011013 : id = "D0001F1334"
            Case keys.key011014 : id = "D0001F1332"
            Case keys.key011015 : id = "D0001F1333"
            Case keys.key011016 : id = "D0001F1402"
            Case keys.key011017 : id = "D0001F1405"
            Case keys.key011018 : id = "D0001F1419"
            Case keys.key011019 : id = "D0001F1501"
            Case keys.key011020 : id = "D0001F1571"
            Case keys.key012001 : id = "D0001F0645"
            Case keys.key012002 : id = "D0001F0646"
            Case keys.key012003 : id = "D0001F0647"
            Case keys.key013000 : id = "D0001F1358"
            Case keys.key020001 : id = "D0001F0648"
            Case keys.key020002 : id = "D0001F0649"
            Case keys.key020003 : id = "D0001F0650"
            Case keys.key020004 : id = "D0001F0651"
            Case keys.key020005 : id = "D0001F0652"
            Case keys.key020006 : id = "D0001F0653"
            Case keys.key020007 : id = "D0001F0654"
            Case keys.key020008 : id = "D0001F0655"
            Case keys.key020009 : id = "D0001F0656"
            Case keys.key020010 : id = "D0001F0657"
            Case keys.key020011 : id = "D0001F0658"
            Case keys.key020012 : id = "D0001F0659"
            Case keys.key020013 : id = "D0001F0660"
            Case keys.key020014 : id = "D0001F0661"
            Case keys.key020015 : id = "D0001F0662"
            Case keys.key020016 : id = "D0001F0663"
            Case keys.key020017 : id = "D0001F0664"
            Case keys.key020018 : id = "D0001F0665"
            Case keys.key020019 : id = "D0001F0666"
            Case keys.key020020 : id = "D0001F0667"
            Case keys.key020021 : id = "D0001F0668"
            Case keys.key020022 : id = "D0001F0669"
            Case keys.key020023 : id = "D0001F0670"
            Case keys.key020024 : id = "D0001F0671"
            Case keys.key020025 : id = "D0001F0672"
            Case keys.key020026 : id = "D0001F0673"
            Case keys.key020027 : id = "D0001F0674"
            Case keys.key020028 : id = "D0001F0675"
            Case keys.Key020034 : id = "D0001F1315"
            Case keys.key020036 : id = "D0001F1191"
            Case keys.key020037 : id = "D0001F1215"
            Case keys.key020038 : id = "D0001F1216"
            Case keys.key020039 : id = "D0001F1217"
            Case keys.key020040 : id = "D0001F1234"
            Case keys.key020041 : id = "D0001F1235"
            Case keys.key020042 : id = "D0001F1236"
            Case keys.key020046 : id = "D0001F1359"
            Case keys.key020047 : id = "D0001F1360"
            Case keys.key020048 : id = "D0001F1589"
            Case keys.key020049 : id = "D0001F1590"
            Case keys.key020050 : id = "D0001F1363"
            Case keys.key020051 : id = "D0001F1591"
            Case keys.key020052 : id = "D0001F1592"
            Case keys.key020053 : id = "D0001F1412"
            Case keys.key020054 : id = "D0001F1361"
            Case keys.key020055 : id = "D0001F1362"
            Case keys.key020056 : id = "D0001F1410"
            Case keys.key020057 : id = "D0001F1411"
            Case keys.key020058 : id = "D0001F1584"
            Case keys.key020059 : id = "D0001F1585"
            Case keys.key020060 : id = "D0001F1586"
            Case keys.key020061 : id = "D0001F1587"
            ' 21001 to 21012 reuse D0001F0676 to D0001F0687, the same ids that 22001 to 22012 use
            ' below.
            Case keys.key021001 : id = "D0001F0676"
            Case keys.key021002 : id = "D0001F0677"
            Case keys.key021003 : id = "D0001F0678"
            Case keys.key021004 : id = "D0001F0679"
            Case keys.key021005 : id = "D0001F0680"
            Case keys.key021006 : id = "D0001F0681"
            Case keys.key021007 : id = "D0001F0682" '"Pop up Outline"
            Case keys.key021008 : id = "D0001F0683" '"Pop up Work Normal"
            Case keys.key021009 : id = "D0001F0684" '"Pop up Up Arrow Normal"
            Case keys.key021010 : id = "D0001F0685" '"Pop up Down Arrow Normal"
            Case keys.key021011 : id = "D0001F0686" '"Pop up Bottom Normal"
            Case keys.key021012 : id = "D0001F0687" '"Pop up Left Normal"
            Case keys.key021013 : id = "D0001F1193" '"Pop up Line"
            Case keys.key021014 : id = "D0001F1194" '"Pop up Turn Right Mouse"
            Case keys.key021015 : id = "D0001F1195" '"Pop up Turn Left Mouse"
            Case keys.key021016 : id = "D0001F1196" '"Pop up Equal Length"
            Case keys.key021017 : id = "D0001F1197" '"Pop up Opposite Lane"
            Case keys.key021018 : id = "D0001F1198" '"Pop up Bus Loading Stop"
            Case keys.key021019 : id = "D0001F1199" '"Pop up Railway Crossing"
            Case keys.key021020 : id = "D0001F1288" '"Pop up Road Name"
            Case keys.key021021 : id = "D0001F1364" '"Pop up Blank Label"
            Case keys.key021022 : id = "D0001F1470" '"Pop up Rotate Vehicle"
            ' Reuses the id of 20004.
            Case keys.key021023 : id = "D0001F0651" '"Pop up Narrow Road"
            Case keys.key022001 : id = "D0001F0676" '"Circle"
            Case keys.key022002 : id = "D0001F0677" '"Arc Large"
            Case keys.key022003 : id = "D0001F0678" '"Arc Small"
            Case keys.key022004 : id = "D0001F0679" '"Triangle Right Large"
            Case keys.key022005 : id = "D0001F0680" '"Triangle Left Large"
            Case keys.key022006 : id = "D0001F0681" '"Triangle Right Small"
            Case keys.key022007 : id = "D0001F0682" '"Triangle Left Small"
            Case keys.key022008 : id = "D0001F0683" '"Triangle Up Left Large"
            Case keys.key022009 : id = "D0001F0684" '"Triangle Down Right Large"
            Case keys.key022010 : id = "D0001F0685" '"Triangle Up Left Small"
            Case keys.key022011 : id = "D0001F0686" '"Triangle Down Right Small"
            Case keys.key022012 : id = "D0001F0687" '"Step"
            Case keys.key022013 : id = "D0001F1365" '"Flag Large"
            Case keys.key022014 : id = "D0001F1366" '"Flag Small"
            Case keys.key022015 : id = "D0001F1367" '"Ellipse"
            ' Reuses the id of 20002.
            Case keys.key022016 : id = "D0001F0649" '"Narrow Road"

            Case keys.key025001 : id = "D0001F0688"
            Case keys.key025002 : id = "D0001F1430"
            Case keys.key026001 : id = "D0001F0689"

            ' The 150000 keys sit between the 26000 and 30000 cases. This position has no effect
            ' because no constant repeats.
            Case keys.key150001 : id = "D0001F1289" '"Travel Time:"
            Case keys.key150002 : id = "D0001F1290" '"Low Speed:"
            Case keys.key150003 : id = "D0001F1291" '"Average Speed:"
            Case keys.key150004 : id = "D0001F1292" '"Travel Distance:"
            Case keys.key150005 : id = "D0001F1293" '"km"
            Case keys.key150006 : id = "D0001F1294" '"Total Stops:"
            Case keys.key150007 : id = "D0001F1295" '"Times"
            Case keys.key150008 : id = "D0001F1296" '"Total Stop Time:"
            Case keys.key150009 : id = "D0001F1297" '"Stop in:"
            Case keys.key150010 : id = "D0001F1298" '"Shock Waves:"
            Case keys.key150011 : id = "D0001F1299" '"Secondary Queue:"
            Case keys.key150012 : id = "D0001F1300" '"Secondary Delay:"
            Case keys.key150013 : id = "D0001F1301" '"Fuel Cost:"
            Case keys.key150014 : id = "D0001F1302" '"CO2 Emission:"
            Case keys.key150015 : id = "D0001F1303" '"NOX Emission:"
            Case keys.key150016 : id = "D0001F1304" '"PM Emission:"
            Case keys.key150017 : id = "D0001F1305" '"STT:"

            Case keys.key030001 : id = "D0001F0690"
            Case keys.key030002 : id = "D0001F0691"
            Case keys.key030003 : id = "D0001F0692"
            Case keys.key030004 : id = "D0001F0693"
            Case keys.key030005 : id = "D0001F0694"
            Case keys.key030006 : id = "D0001F0695"
            Case keys.key030007 : id = "D0001F0696"
            Case keys.key030008 : id = "D0001F0697"
            Case keys.key030009 : id = "D0001F0698"
            Case keys.key030010 : id = "D0001F0699"
            Case keys.key030011 : id = "D0001F0700"
            Case keys.key030012 : id = "D0001F0701"
            Case keys.key030013 : id = "D0001F0702"
            Case keys.key030014 : id = "D0001F1421"
            Case keys.key030015 : id = "D0001F1422"
            Case keys.key030016 : id = "D0001F1423"
            Case keys.key030017 : id = "D0001F1424"

            Case keys.key035001 : id = "D0001F0703"
            Case keys.key035002 : id = "D0001F0704"
            Case keys.key035003 : id = "D0001F0705"
            Case keys.key035004 : id = "D0001F0706"

            Case keys.key036001 : id = "D0001F0707"
            Case keys.key036002 : id = "D0001F0708"
            Case keys.key036003 : id = "D0001F0709"

            Case keys.key040001 : id = "D0001F0710"
            Case keys.key040002 : id = "D0001F0711"
            Case keys.key040003 : id = "D0001F0712"
            Case keys.key040004 : id = "D0001F0713"
            Case keys.key040005 : id = "D0001F0714"
            Case keys.key040006 : id = "D0001F0715"
            Case keys.key040007 : id = "D0001F0716"
            Case keys.key040008 : id = "D0001F0717"
            Case keys.key040009 : id = "D0001F0718"
            Case keys.key040010 : id = "D0001F0719"
            Case keys.key040011 : id = "D0001F0720"
            Case keys.key040012 : id = "D0001F0721"
            Case keys.key040013 : id = "D0001F0722"
            Case keys.key040014 : id = "D0001F0723"
            Case keys.key040015 : id = "D0001F0724"
            Case keys.key040016 : id = "D0001F0725"
            Case keys.key040017 : id = "D0001F0726"
            Case keys.key040018 : id = "D0001F0727"
            Case keys.key040019 : id = "D0001F0728"
            Case keys.key040020 : id = "D0001F0729"
            Case keys.key040021 : id = "D0001F0730"
            Case keys.key040022 : id = "D0001F0731"
            Case keys.key040023 : id = "D0001F0732"
            Case keys.key040024 : id = "D0001F0733"
            Case keys.key040025 : id = "D0001F0734"
            Case keys.key040026 : id = "D0001F0735"
            Case keys.key040027 : id = "D0001F0736"
            Case keys.key040028 : id = "D0001F0737"
            Case keys.key040029 : id = "D0001F0738"
            Case keys.key040030 : id = "D0001F0739"
            Case keys.key040031 : id = "D0001F0740"
            Case keys.key040032 : id = "D0001F0741"
            Case keys.key040033 : id = "D0001F0742"
            Case keys.key040034 : id = "D0001F0743"
            Case keys.key040035 : id = "D0001F0744"
            Case keys.key040036 : id = "D0001F0745"
            Case keys.key040037 : id = "D0001F0746"
            Case keys.key040038 : id = "D0001F0747"
            Case keys.key040039 : id = "D0001F0748"
            Case keys.key040040 : id = "D0001F0749"
            Case keys.key040041 : id = "D0001F0750"
            Case keys.key040042 : id = "D0001F0751"
            Case keys.key040043 : id = "D0001F0752"
            Case keys.key040044 : id = "D0001F0753"
            Case keys.key040045 : id = "D0001F0754"
            Case keys.key040046 : id = "D0001F0755"
            Case keys.key040047 : id = "D0001F0756"
            Case keys.key040048 : id = "D0001F0757"
            Case keys.key040049 : id = "D0001F0758"
            Case keys.key040050 : id = "D0001F0759"
            Case keys.key040051 : id = "D0001F0760"
            Case keys.key040052 : id = "D0001F0761"
            Case keys.key040053 : id = "D0001F0762"
            Case keys.key040054 : id = "D0001F0763"
            Case keys.key040055 : id = "D0001F0764"
            Case keys.key040056 : id = "D0001F0765"
            Case keys.key040057 : id = "D0001F0766"
            Case keys.key040058 : id = "D0001F0767"
            Case keys.key040059 : id = "D0001F0768"
            Case keys.key040060 : id = "D0001F0769"
            Case keys.key040061 : id = "D0001F0770"
            Case keys.key040062 : id = "D0001F0771"
            Case keys.key040063 : id = "D0001F0772"
            Case keys.key040064 : id = "D0001F0773"
            Case keys.key040065 : id = "D0001F0774"
            Case keys.key040066 : id = "D0001F0775"
            Case keys.key040067 : id = "D0001F0776"
            Case keys.key040068 : id = "D0001F0777"
            Case keys.key040069 : id = "D0001F0778"
            Case keys.key040070 : id = "D0001F0779"
            Case keys.key040071 : id = "D0001F0780"
            Case keys.key040072 : id = "D0001F0781"
            Case keys.key040073 : id = "D0001F0782"
            Case keys.key040074 : id = "D0001F0783"
            Case keys.key040075 : id = "D0001F0784"
            Case keys.key040076 : id = "D0001F0785"
            Case keys.key040077 : id = "D0001F0786"
            Case keys.key040078 : id = "D0001F0787"
            Case keys.key040079 : id = "D0001F0788"
            Case keys.key040080 : id = "D0001F0789"
            Case keys.key040081 : id = "D0001F0790"
            Case keys.key040082 : id = "D0001F0791"
            Case keys.key040083 : id = "D0001F0792"
            Case keys.key040084 : id = "D0001F0793"
            Case keys.key040085 : id = "D0001F0794"
            Case keys.key040086 : id = "D0001F1306"
            Case keys.key040087 : id = "D0001F1307"
            Case keys.key040088 : id = "D0001F1308"
            Case keys.key040089 : id = "D0001F1309"
            Case keys.key040090 : id = "D0001F1310"
            Case keys.key040091 : id = "D0001F1311"
            Case keys.key040092 : id = "D0001F1312"
            Case keys.key040093 : id = "D0001F1313"
            Case keys.key040101 : id = "D0001F0795"
            Case keys.key040103 : id = "D0001F0796"
            Case keys.key040104 : id = "D0001F0797"
            ' The override routines give 40104 different ids: D0001F1391 in getTextIdByEuro and
            ' getTextIdByAfrica, and D0001F1597 in getTextIdByAsia and getTextIdByIndia. It gets
            ' D0001F1392 in getTextIdByME and getTextIdByJP, D0001F1393 in getTextIdByNA, and
            ' D0001F0988 in both carrier routines. getTextId applies getTextIdByEuro after this
            ' table, so 40104 ends with D0001F1391.
            Case keys.key040105 : id = "D0001F0798"
            Case keys.key040106 : id = "D0001F0799"
            Case keys.key040131 : id = "D0001F0800"
            Case keys.key040132 : id = "D0001F0801"
            Case keys.key040133 : id = "D0001F0802"
            Case keys.key040134 : id = "D0001F0803"
            Case keys.key090001 : id = "D0001F0914" 'Displayed at leg color property screen, if synchronous is "No"

            'MES specific
            Case keys.key040201 : id = "D0001F1368"
            ' The 40200 keys follow the 90001 case here; placing them anywhere in the Select gives
            ' the same result.
            Case keys.key040202 : id = "D0001F1369"
            Case keys.key040203 : id = "D0001F1370"
            Case keys.key040204 : id = "D0001F1371"
            Case keys.key040205 : id = "D0001F1372"
            Case keys.key040206 : id = "D0001F1373"
            Case keys.key040207 : id = "D0001F1374"
            Case keys.key040208 : id = "D0001F1375"

            Case keys.key050001 : id = "D0001F0804"
            Case keys.key050002 : id = "D0001F0805"
            Case keys.key050003 : id = "D0001F0806"
            Case keys.key050004 : id = "D0001F0807"
            Case keys.key050005 : id = "D0001F0808"
            Case keys.key050006 : id = "D0001F0809"
            Case keys.key050007 : id = "D0001F0810"
            Case keys.key050008 : id = "D0001F0811"
            Case keys.key050009 : id = "D0001F0812"
            Case keys.key050010 : id = "D0001F0813"
            Case keys.key050011 : id = "D0001F0814"
            Case keys.key050012 : id = "D0001F1594"
            ' getTextIdByEuro later replaces this id with D0001F1583.
            Case keys.key050013 : id = "D0001F1043"
            Case keys.key050014 : id = "D0001F1583"

            Case keys.key050200 : id = "D0001F0815"
            Case keys.key050201 : id = "D0001F0816"
            Case keys.key050202 : id = "D0001F0817"
            Case keys.key050203 : id = "D0001F0818"
            Case keys.key050204 : id = "D0001F0819"
            Case keys.key050205 : id = "D0001F0820"
            Case keys.key050206 : id = "D0001F0821"
            Case keys.key050207 : id = "D0001F0822"
            Case keys.key050208 : id = "D0001F0823"
            Case keys.key050209 : id = "D0001F0824"
            Case keys.key050210 : id = "D0001F0825"
            Case keys.key050211 : id = "D0001F0826"
            Case keys.key050212 : id = "D0001F0827"
            Case keys.key050213 : id = "D0001F0828"
            Case keys.key050214 : id = "D0001F0829"
            Case keys.key050215 : id = "D0001F0830"
            Case keys.key050216 : id = "D0001F0831"
            Case keys.key050217 : id = "D0001F0832"
            Case keys.key050218 : id = "D0001F0833"
            Case keys.key050219 : id = "D0001F0834"
            Case keys.key050220 : id = "D0001F0835"
            Case keys.key050221 : id = "D0001F0836"
            Case keys.key050222 : id = "D0001F0837"
            Case keys.key050223 : id = "D0001F0838"
            Case keys.key050224 : id = "D0001F0839"
            Case keys.key050225 : id = "D0001F0840"
            Case keys.key050226 : id = "D0001F0841"
            Case keys.key050227 : id = "D0001F0842"
            Case keys.key050228 : id = "D0001F0843"
            Case keys.key050229 : id = "D0001F1376"
            Case keys.key050230 : id = "D0001F1183"

            Case keys.key050301 : id = "D0001F0844"

            Case keys.key050401 : id = "D0001F0845"
            Case keys.key050402 : id = "D0001F0846"
            Case keys.key050403 : id = "D0001F0847"
            Case keys.key050404 : id = "D0001F0848"
            Case keys.key050405 : id = "D0001F0849"
            Case keys.key050406 : id = "D0001F0850"
            Case keys.key050407 : id = "D0001F0851"
            Case keys.key050408 : id = "D0001F0852"
            Case keys.key050409 : id = "D0001F0853"
            Case keys.key050410 : id = "D0001F0854"
            Case keys.key050411 : id = "D0001F0855"
            Case keys.key050412 : id = "D0001F0856"
            Case keys.key050413 : id = "D0001F0857"
            Case keys.key050414 : id = "D0001F0858"
            Case keys.key050415 : id = "D0001F0859"
            Case keys.key050416 : id = "D0001F0860"
            Case keys.key050417 : id = "D0001F0861"
            Case keys.key050418 : id = "D0001F0862"
            Case keys.key050419 : id = "D0001F0863"
            Case keys.key050420 : id = "D0001F0864"
            ' 50484 is placed ahead of 50421 to 50424, which makes no difference. getTextIdByJP
            ' keeps this key's incoming id through its empty branch.
            Case keys.key050484 : id = "D0001F1255"

            ' 50421 to 50424 are the only keys from 50421 to 50482 with a base id. 50422 shares
            ' D0001F1357 with 50487, and getTextIdByEuro replaces the id of 50423.
            Case keys.key050421 : id = "D0001F1356"
            Case keys.key050422 : id = "D0001F1357"
            Case keys.key050423 : id = "D0001F1394"
            Case keys.key050424 : id = "D0001F1395"

            Case keys.key050483 : id = "D0001F1186"
            Case keys.key050485 : id = "D0001F1286"
            Case keys.key050486 : id = "D0001F1418"
            Case keys.key050487 : id = "D0001F1357"
            ' 50488 and 50489 resolve to the same id.
            Case keys.key050488 : id = "D0001F1425"
            Case keys.key050489 : id = "D0001F1425"
            Case keys.key050490 : id = "D0001F1398"
            Case keys.key050491 : id = "D0001F1476"
            Case keys.key050492 : id = "D0001F1477"
            Case keys.key050493 : id = "D0001F1478"
            Case keys.key050494 : id = "D0001F1479"
            Case keys.key050495 : id = "D0001F1480"
            Case keys.key050496 : id = "D0001F1481"
            Case keys.key050497 : id = "D0001F1482"
            Case keys.key050498 : id = "D0001F1483"

            Case keys.key050501 : id = "D0001F0892"
            Case keys.key050502 : id = "D0001F0893"
            Case keys.key050503 : id = "D0001F0894"
            Case keys.key050504 : id = "D0001F0895"
            Case keys.key050505 : id = "D0001F0896"
            Case keys.key050506 : id = "D0001F0897"
            Case keys.key050507 : id = "D0001F1426"
            Case keys.key050508 : id = "D0001F1427"
            Case keys.key050509 : id = "D0001F1428"
            Case keys.key050510 : id = "D0001F1429"
            Case keys.key050511 : id = "D0001F1484"
            ' 50512 to 50514 reuse the ids of 30015 to 30017.
            Case keys.key050512 : id = "D0001F1422"
            Case keys.key050513 : id = "D0001F1423"
            Case keys.key050514 : id = "D0001F1424"

            Case keys.key050601 : id = "D0001F0898"
            Case keys.key050602 : id = "D0001F0899"
            Case keys.key050603 : id = "D0001F1190"
            ' Same id as 140020.
            Case keys.key050604 : id = "D0001F1454"

            Case keys.key050701 : id = "D0001F0900"
            Case keys.key050702 : id = "D0001F0901"
            Case keys.key050703 : id = "D0001F0902"
            Case keys.key050704 : id = "D0001F0903"
            ' getTextIdByEuro replaces this with D0001F1381. Every override routine except
            ' getTextIdByJP and getTextIdByNA uses that same replacement.
            Case keys.key050705 : id = "D0001F1192"
            Case keys.key050706 : id = "D0001F1390"
            Case keys.key050707 : id = "D0001F1471"

            Case keys.key050801 : id = "D0001F1382"
            Case keys.key050802 : id = "D0001F1486"
            Case keys.key050803 : id = "D0001F1487"
            Case keys.key050804 : id = "D0001F1488"
            Case keys.key050805 : id = "D0001F1605"

            ' 50901 and 51001 share one id.
            Case keys.key050901 : id = "D0001F1396"
            Case keys.key051001 : id = "D0001F1396"
            Case keys.key052001 : id = "D0001F1397"

            Case keys.key060000 : id = "D0001F1383"
            Case keys.key060001 : id = "D0001F0904"
            Case keys.key060002 : id = "D0001F0905"
            Case keys.key060003 : id = "D0001F0906"
            Case keys.key060004 : id = "D0001F0907"
            Case keys.key060005 : id = "D0001F0908"
            Case keys.key060006 : id = "D0001F0909"
            Case keys.key060007 : id = "D0001F0910"
            Case keys.key060008 : id = "D0001F0911"
            Case keys.key060009 : id = "D0001F0912"
            Case keys.key060010 : id = "D0001F0913"

            Case keys.key070000 : id = "D0001F1384"
            Case keys.key070001 : id = "D0001F1119"
            Case keys.key070002 : id = "D0001F1120"
            Case keys.key070003 : id = "D0001F1121"
            Case keys.key070004 : id = "D0001F1122"
            Case keys.key070005 : id = "D0001F1123"
            Case keys.key070006 : id = "D0001F1124"
            Case keys.key070007 : id = "D0001F1125"
            Case keys.key070008 : id = "D0001F1126"
            Case keys.key070009 : id = "D0001F1127"
            Case keys.key070010 : id = "D0001F1128"
            Case keys.key070011 : id = "D0001F1129"
            Case keys.key070012 : id = "D0001F1130"
            Case keys.key070013 : id = "D0001F1131"
            Case keys.key070014 : id = "D0001F1146"
            Case keys.key070015 : id = "D0001F1147"
            Case keys.key070016 : id = "D0001F1148"
            Case keys.key070017 : id = "D0001F1149"
            Case keys.key070018 : id = "D0001F1150"
            Case keys.key070019 : id = "D0001F1151"
            Case keys.key070020 : id = "D0001F1152"
            Case keys.key070021 : id = "D0001F1153"
            Case keys.key070022 : id = "D0001F1154"
            Case keys.key070023 : id = "D0001F1155"
            Case keys.key070024 : id = "D0001F1156"
            Case keys.key070025 : id = "D0001F1157"
            Case keys.key070026 : id = "D0001F1158"
            Case keys.key070027 : id = "D0001F1159"
            Case keys.key070028 : id = "D0001F1160"
            Case keys.key070029 : id = "D0001F1161"
            Case keys.key070030 : id = "D0001F1162"
            Case keys.key070031 : id = "D0001F1163"
            Case keys.key070032 : id = "D0001F1164"
            Case keys.key070033 : id = "D0001F1165"
            Case keys.key070034 : id = "D0001F1166"
            Case keys.key070035 : id = "D0001F1167"
            Case keys.key070036 : id = "D0001F1168"
            Case keys.key070037 : id = "D0001F1169"
            Case keys.key070038 : id = "D0001F1170"
            Case keys.key070039 : id = "D0001F1171"
            Case keys.key070040 : id = "D0001F1172"
            Case keys.key070041 : id = "D0001F1173"
            Case keys.key070042 : id = "D0001F1174"
            Case keys.key070043 : id = "D0001F1175"
            Case keys.key070044 : id = "D0001F1176"
            Case keys.key070045 : id = "D0001F1205"
            Case keys.key070046 : id = "D0001F1206"
            Case keys.key070047 : id = "D0001F1207"
            Case keys.key070048 : id = "D0001F1208"
            Case keys.key070049 : id = "D0001F1209"
            Case keys.key070050 : id = "D0001F1210"
            Case keys.key070051 : id = "D0001F1211"

            Case keys.key070052 : id = "D0001F1273"
            Case keys.key070053 : id = "D0001F1274"
            Case keys.key070054 : id = "D0001F1275"
            Case keys.key070055 : id = "D0001F1276"
            Case keys.key070056 : id = "D0001F1277"
            Case keys.key070057 : id = "D0001F1278"
            Case keys.key070058 : id = "D0001F1279"
            Case keys.key070059 : id = "D0001F1280"
            Case keys.key070060 : id = "D0001F1281"
            Case keys.key070061 : id = "D0001F1282"
            Case keys.key071000 : id = "D0001F1385"
            Case keys.key071001 : id = "D0001F1399"
            Case keys.key071002 : id = "D0001F1400"
            Case keys.key071003 : id = "D0001F1401"
            Case keys.key071004 : id = "D0001F1403"
            Case keys.key071005 : id = "D0001F1404"
            Case keys.key071006 : id = "D0001F1413"
            Case keys.key071007 : id = "D0001F1435"
            ' getTextIdByEuro replaces this id with D0001F1489.
            Case keys.key071008 : id = "D0001F1453"
            Case keys.key071009 : id = "D0001F1466"
            Case keys.key071010 : id = "D0001F1467"
            Case keys.key071011 : id = "D0001F1468"
            Case keys.key071012 : id = "D0001F1469"
            Case keys.key071013 : id = "D0001F1533"
            Case keys.key071014 : id = "D0001F1534"
            Case keys.key071015 : id = "D0001F1606"
            Case keys.key100001 : id = "D0001F0915"
            Case keys.key100002 : id = "D0001F0916"
            Case keys.key100003 : id = "D0001F0917"
            Case keys.key100004 : id = "D0001F0918"
            Case keys.key100005 : id = "D0001F0919"
            Case keys.key100006 : id = "D0001F0920"
            Case keys.key100007 : id = "D0001F0921"
            Case keys.key100008 : id = "D0001F0922"
            Case keys.key100009 : id = "D0001F0923"
            Case keys.key100010 : id = "D0001F0924"
            Case keys.key100011 : id = "D0001F0925"
            Case keys.key100012 : id = "D0001F0926"
            Case keys.key100013 : id = "D0001F0927"
            Case keys.key100014 : id = "D0001F1386"
            Case keys.key100015 : id = "D0001F1387"

            Case keys.key110001 : id = "D0001F0928"
            Case keys.key110002 : id = "D0001F0929"
            Case keys.key110003 : id = "D0001F0930"
            Case keys.key110004 : id = "D0001F0931"
            Case keys.key110005 : id = "D0001F0932"
            Case keys.key110006 : id = "D0001F0933"
            Case keys.key110007 : id = "D0001F0934"
            Case keys.key110008 : id = "D0001F0935"
            Case keys.key110009 : id = "D0001F0936"
            Case keys.key110010 : id = "D0001F0937"
            Case keys.key110011 : id = "D0001F0938"
            Case keys.key110012 : id = "D0001F0939"
            Case keys.key110013 : id = "D0001F0940"
            Case keys.key110014 : id = "D0001F1388"
            Case keys.key110015 : id = "D0001F1389"
            Case keys.key110016 : id = "D0001F1420"

            ' Key110017 to Key110020 are written with a capital K to match their declarations,
            ' though Visual Basic would accept either case.
            Case keys.Key110017 : id = "D0001F1443" '"&ID"
            Case keys.Key110018 : id = "D0001F1530" '"&Status Name"
            ' getTextIdByEuro replaces this with D0001F1532, the id 110020 already uses, so both
            ' keys end up with the same text.
            Case keys.Key110019 : id = "D0001F1531" '"&Coordination Name"
            Case keys.Key110020 : id = "D0001F1532" '"&Cycle Length(s)" - SOP
            Case keys.key110021 : id = "D0001F1500" '"&Speed(km/h)"
            Case keys.key110022 : id = "D0001F1529" '"OFF"(m)"
            Case keys.key120001 : id = "D0001F0941"
            Case keys.key120002 : id = "D0001F0942"
            Case keys.key120003 : id = "D0001F0943"
            Case keys.key120004 : id = "D0001F0944"
            Case keys.key120005 : id = "DO001O0015" '"1F_Load_Case.inf File Not Found!"
            Case keys.key120006 : id = "DO001O0016" '"1P_PerLinkControl.inf File Not Found!"
            Case keys.key120007 : id = "D0001F0947"
            Case keys.key120008 : id = "D0001F0948"
            Case keys.key120009 : id = "D0001F0949"
            Case keys.key120010 : id = "D0001F0950"
            Case keys.key120011 : id = "DO001O0035" '"All Nodes are Control Nodes, Rerun after Place Control Node!"
            Case keys.key120012 : id = "DO001O0036" '"Some Nodes are Control Nodes, Rerun after Place Control Node!"
            Case keys.key120013 : id = "DO001O0037" '"Signal Need To Set Outside!"
            Case keys.key120014 : id = "DO001O0008" '"Perlink Traffic Control Must be Green Pass or Green Red at Mix-Signal"
            Case keys.key120015 : id = "D0001F1351" '"Car Only Group can be at Both First and Last Place"
            Case keys.key120016 : id = "D0001F1352" '"Car Only Group Need go Through"
            Case keys.key120017 : id = "D0001F1353" '"Moto Only Group Need go Through"
            ' Shares its id with 140019.
            Case keys.key120018 : id = "D0116F0019" '"File Read Error!"
            Case keys.key120019 : id = "D0001F1489" '"Cannot Create Car/Moto-Only Turn group here"
            Case keys.key120020 : id = "D0001F1527" '"Fixed time!"
            Case keys.key120021 : id = "D0001F1572" '"Truck and Car Only Group Need go Through"
            Case keys.key120022 : id = "D0001F1573" '"Truck and Moto Only Group Need go Through"
            Case keys.key120023 : id = "D0001F1574" '"Car and Car Only Group Need go Through"
            Case keys.key120024 : id = "D0001F1575" '"Car and Moto Only Group Need go Through"
            Case keys.key120025 : id = "D0001F1576" '"T_Car Only Group Need go Through"
            Case keys.key120026 : id = "D0001F1577" '"T_Moto Only Group Need go Through"
            Case keys.key120027 : id = "D0001F1578" '"Car Similar Group Need go Through"
            Case keys.key120028 : id = "D0001F1579" '"Similar Group Need go Through"
            Case keys.key130001 : id = "D0116F0000" '"Plotter loading..."
            Case keys.key140001 : id = "D0116F0001" '"1. File(F)"
            Case keys.key140002 : id = "D0116F0002" '"2. Edit (E)"
            Case keys.key140003 : id = "D0116F0003" '"3. View (V)"
            Case keys.key140004 : id = "D0116F0004" '"4. Control (T)"
            Case keys.key140005 : id = "D0116F0005" '"5.  Drawing (D)"
            Case keys.key140006 : id = "D0116F0006" '"6.  Animation (A)"
            Case keys.key140007 : id = "D0116F0007" '"7.  Analysis (Z)"
            Case keys.key140008 : id = "D0116F0008" '"8.  History (H)"
            Case keys.key140009 : id = "D0116F0009" '"9.  Macro (M)"
            Case keys.key140010 : id = "D0116F0010" '"10. Signal (S)"
            Case keys.key140011 : id = "D0116F0011" '"11. Fine Tune (U)"
            Case keys.key140012 : id = "D0116F0012" '"12. Drawing Audit (X)"
            Case keys.key140013 : id = "D0116F0013" '"13. Window (W)"
            Case keys.key140014 : id = "D0116F0014" '"14. Language (L)"
            Case keys.key140015 : id = "D0116F0015" '"15. Customize (Q)"
            Case keys.key140016 : id = "D0116F0016" '"16. Help (U)"
            Case keys.key140017 : id = "D0116F0017" '"17. Help (U)"
            Case keys.key140018 : id = "D0116F0018" '"18. Window Menu when not at split mode"
            Case keys.key140019 : id = "D0116F0019" '"19. Window Menu when not at split mode"
            ' Shares its id with 50604.
            Case keys.key140020 : id = "D0001F1454" '"Pop up Edit of Rotate Vehicle"
        End Select

        ' Runs last, so its ids win over the table above. For example, 10018 changes from
        ' D0001F0636 to D0001F1219, and 10028, which had no Case above, gets D0001F1221. Keys it
        ' does not list keep the id computed above.
        getTextIdByEuro(id)

        ' An empty result here makes Text skip the resource lookup.
        Return id
    End Function

    ''' <summary>
    ''' Override table of the same shape as getTextIdByEuro: it changes id by reference only for the
    ''' twelve keys it lists and leaves any other key's id as passed in. Compared with
    ''' getTextIdByEuro, it adds 20027, 50425 and 110017 and lacks 10038, 10048 and 50423.
    ''' </summary>
    Private Sub getTextIdByAfrica(ByRef id As String)
        Select Case _key
            Case keys.key010018 : id = "D0001F1219"
            Case keys.key011019 : id = "D0001F1570"
            Case keys.key010028 : id = "D0001F1221"
            Case keys.key020027 : id = "D0001F1256"
            Case keys.key040104 : id = "D0001F1391"
            Case keys.key050013 : id = "D0001F1583"
            Case keys.key050705 : id = "D0001F1381"
            Case keys.key050486 : id = "D0001F1356"
            Case keys.key050425 : id = "D0001F1492"
            Case keys.key071008 : id = "D0001F1489"
            Case keys.Key110017 : id = "D0001F1595"
            Case keys.Key110019 : id = "D0001F1532"
        End Select
    End Sub

    ''' <summary>
    ''' Override table for keys in the 10000, 20000, 21000, 40000, 50000 and 110000 ranges. Like the
    ''' others, it rewrites id only for the keys it lists. 40104 gets D0001F1597 here, an id shared
    ''' only with getTextIdByIndia.
    ''' </summary>
    Private Sub getTextIdByAsia(ByRef id As String)
        Select Case _key
            Case keys.key010004 : id = "D0001F0952"
            Case keys.key020019 : id = "D0001F0969"
            Case keys.key020058 : id = "D0001F1593"
            Case keys.key021001 : id = "D0001F0977"
            Case keys.key021003 : id = "D0001F0978"
            Case keys.key021005 : id = "D0001F0979"
            Case keys.key021006 : id = "D0001F0980"
            Case keys.key040104 : id = "D0001F1597"
            Case keys.key050705 : id = "D0001F1381"
            Case keys.key050505 : id = "D0001F0994"
            Case keys.key050425 : id = "D0001F1492"
            ' keys.Key110021 binds to key110021, since case is ignored. The id it sets is the one
            ' the main table gives 110022.
            Case keys.Key110021 : id = "D0001F1529"
            ' 21002 and 21004 match this branch, which has no statement, so their incoming id is
            ' kept rather than cleared.
            Case keys.key021002, keys.key021004
                'Symbol Minimize/Maximize is not in the table

        End Select
    End Sub

    ''' <summary>
    ''' The only override routine getTextId calls. It rewrites id for twelve keys and leaves all
    ''' others as the main table computed them. For 10028 and 10048 it supplies the only id they
    ''' get, since the main table has none.
    ''' </summary>
    Private Sub getTextIdByEuro(ByRef id As String)
        Select Case _key
            Case keys.key010018 : id = "D0001F1219"
            Case keys.key010028 : id = "D0001F1221"
            ' Replaces the main table's D0001F1588 for 10038.
            Case keys.key010038 : id = "D0001F1446"
            Case keys.key010048 : id = "D0001F1563"
            Case keys.key011019 : id = "D0001F1570"
            Case keys.key040104 : id = "D0001F1391"
            Case keys.key050013 : id = "D0001F1583"
            Case keys.key050486 : id = "D0001F1356"
            Case keys.key050705 : id = "D0001F1381"
            Case keys.key071008 : id = "D0001F1489"
            ' 50423 changes from D0001F1394 to D0001F1492.
            Case keys.key050423 : id = "D0001F1492"
            Case keys.Key110019 : id = "D0001F1532"
        End Select

    End Sub

    ''' <summary>
    ''' Override table that reuses the getTextIdByAsia ids for 10004, 20019, 21001, 21003, 21005,
    ''' 21006 and 40104. It adds the getTextIdByEuro-style entries for 10018, 10028, 50013, 50423,
    ''' 50486 and 50705, plus its own id for 10039. Ids change only for listed keys.
    ''' </summary>
    Private Sub getTextIdByIndia(ByRef id As String)
        Select Case _key
            Case keys.key010004 : id = "D0001F0952"
            Case keys.key010018 : id = "D0001F1219"
            Case keys.key010028 : id = "D0001F1221"
            Case keys.key010039 : id = "D0001F1567"
            Case keys.key020019 : id = "D0001F0969"
            Case keys.key021001 : id = "D0001F0977"
            Case keys.key021003 : id = "D0001F0978"
            Case keys.key021005 : id = "D0001F0979"
            Case keys.key021006 : id = "D0001F0980"
            Case keys.key040104 : id = "D0001F1597"
            Case keys.key050013 : id = "D0001F1583"
            Case keys.key050705 : id = "D0001F1381"
            Case keys.key050486 : id = "D0001F1356"
            Case keys.key050423 : id = "D0001F1492"
            ' As in getTextIdByAsia, 21002 and 21004 keep their incoming ids through this empty
            ' branch.
            Case keys.key021002, keys.key021004
                'Symbol Minimize/Maximize is not in the table
        End Select

    End Sub

    ''' <summary>
    ''' Override table for twelve keys, several of whose ids also appear in other routines. 10017
    ''' and 20020 get the same ids as in getTextIdByJP, and 110017 the same as in getTextIdByAfrica.
    ''' 20026 is given the id the main table uses for 20036.
    ''' </summary>
    Private Sub getTextIdByME(ByRef id As String)
        Select Case _key
            Case keys.key010017 : id = "D0001F0954"
            Case keys.key010028 : id = "D0001F1221"
            Case keys.key010042 : id = "D0001F1450"
            Case keys.key020019 : id = "D0001F0969"
            Case keys.key020020 : id = "D0001F0971"
            Case keys.key020026 : id = "D0001F1191"
            Case keys.key040104 : id = "D0001F1392"
            Case keys.key050013 : id = "D0001F1583"
            Case keys.key050486 : id = "D0001F1356"
            Case keys.key050423 : id = "D0001F1492"
            Case keys.key050705 : id = "D0001F1381"
            Case keys.Key110017 : id = "D0001F1595"
        End Select
    End Sub
    ''' <summary>
    ''' The largest override table. It gives ids to many keys the main table leaves empty: 10020 to
    ''' 10025, 10027 to 10029, 10033, 10048, 10050, 10051, 20029 to 20033, 20035, 20043, 20044 and
    ''' 25003. It also covers 50425 to 50482, 50499, 50500 and 50515 to 50530. Its several empty
    ''' branches keep the incoming id for the keys they list.
    ''' </summary>
    Private Sub getTextIdByJP(ByRef id As String)
        Select Case _key
            Case keys.key010017 : id = "D0001F0954"
            Case keys.key010018 : id = "D0001F1219"
            Case keys.key010019 : id = "D0001F1016"
            Case keys.key010020 : id = "D0001F1017"
            Case keys.key010021 : id = "D0001F1019"
            Case keys.key010022 : id = "D0001F1099"
            Case keys.key010023 : id = "D0001F1100"
            Case keys.key010024 : id = "D0001F1101"
            Case keys.key010025 : id = "D0001F1113"
            Case keys.key010027 : id = "D0001F1220"
            Case keys.key010028 : id = "D0001F1221"
            Case keys.key010029 : id = "D0001F1212"
            ' These twelve keys all have main-table ids, and this empty branch passes each one
            ' through unchanged.
            Case keys.key010026, keys.key010030, keys.key010031, keys.key010032, keys.key010034, keys.key010035, keys.key010036, keys.key010037, keys.key010038, keys.key010039, keys.key010040, keys.key010041
                'Symbol Minimize/Maximize is not in the table
            Case keys.key010033 : id = "D0001F1272"
            Case keys.key010042 : id = "D0001F1450"
            Case keys.key010043 : id = "D0001F1497"
            Case keys.key010044 : id = "D0001F1498"
            Case keys.key010045 : id = "D0001F1499"
            ' 10046 passes through this empty branch, so it keeps its main-table id.
            Case keys.key010046
                'Symbol Minimize/Maximize is not in the table
            Case keys.key010047 : id = "D0001F1540"
            Case keys.key010048 : id = "D0001F1541"
            Case keys.key010049 : id = "D0001F1568"
            Case keys.key010050 : id = "D0001F1569"
            Case keys.key010051 : id = "D0001F1580"
            Case keys.key020019 : id = "D0001F0969"
            Case keys.key020020 : id = "D0001F0971"
            ' 20021 to 20025 keep their incoming ids; the main table maps each of them.
            Case keys.key020021, keys.key020022, keys.key020023, keys.key020024, keys.key020025
                'Symbol Minimize/Maximize is not in the table
            Case keys.key020026 : id = "D0001F1013"
            Case keys.key020027 : id = "D0001F1014"
            Case keys.key020028 : id = "D0001F1015"
            Case keys.key020029 : id = "D0001F1018"
            Case keys.key020030 : id = "D0001F1102"
            Case keys.key020031 : id = "D0001F1103"
            Case keys.key020032 : id = "D0001F1104"
            Case keys.key020033 : id = "D0001F1114"
            ' keys.key020034 binds to the member declared as Key020034, since Visual Basic ignores
            ' identifier case.
            Case keys.key020034 : id = "D0001F1181"
            Case keys.key020035 : id = "D0001F1185"
            ' 20036 to 20042 pass through with their main-table ids.
            Case keys.key020036, keys.key020037, keys.key020038, keys.key020039, keys.key020040, keys.key020041, keys.key020042
                'Symbol Minimize/Maximize is not in the table
            Case keys.key020043 : id = "D0001F0674"
            Case keys.key020044 : id = "D0001F1350"
            Case keys.key020051 : id = "D0001F1406"
            Case keys.key020052 : id = "D0001F1407"
            Case keys.key020053 : id = "D0001F1408"
            Case keys.key020054 : id = "D0001F1409"
            Case keys.key025002 : id = "D0001F1020"
            Case keys.key025003 : id = "D0001F1021"
            ' 120001 is the only key above 110000 that this routine overrides.
            Case keys.key120001 : id = "D0001F1180"
            Case keys.key040104 : id = "D0001F1392"
            Case keys.key050012 : id = "DO005O0011"
            Case keys.key050227 : id = "D0001F1044"
            Case keys.key050421 : id = "D0001F1045"
            Case keys.key050422 : id = "D0001F1046"
            Case keys.key050423 : id = "D0001F1047"
            Case keys.key050424 : id = "D0001F1048"
            Case keys.key050425 : id = "D0001F1049"
            Case keys.key050426 : id = "D0001F1050"
            Case keys.key050427 : id = "D0001F1051"
            Case keys.key050428 : id = "D0001F1052"
            Case keys.key050429 : id = "D0001F1053"
            Case keys.key050430 : id = "D0001F1054"
            Case keys.key050431 : id = "D0001F1055"
            Case keys.key050432 : id = "D0001F1056"
            Case keys.key050433 : id = "D0001F1057"
            Case keys.key050434 : id = "D0001F1058"
            Case keys.key050435 : id = "D0001F1059"
            Case keys.key050436 : id = "D0001F1060"
            Case keys.key050437 : id = "D0001F1061"
            Case keys.key050438 : id = "D0001F1062"
            Case keys.key050439 : id = "D0001F1063"
            Case keys.key050440 : id = "D0001F1064"
            Case keys.key050441 : id = "D0001F1065"
            Case keys.key050442 : id = "D0001F1066"
            Case keys.key050443 : id = "D0001F1067"
            Case keys.key050444 : id = "D0001F1068"
            Case keys.key050445 : id = "D0001F1069"
            Case keys.key050446 : id = "D0001F1070"
            Case keys.key050447 : id = "D0001F1071"
            Case keys.key050448 : id = "D0001F1072"
            Case keys.key050449 : id = "D0001F1073"
            Case keys.key050450 : id = "D0001F1074"
            Case keys.key050451 : id = "D0001F1075"
            Case keys.key050452 : id = "D0001F1076"
            Case keys.key050453 : id = "D0001F1077"
            Case keys.key050454 : id = "D0001F1078"
            Case keys.key050455 : id = "D0001F1079"
            Case keys.key050456 : id = "D0001F1080"
            Case keys.key050457 : id = "D0001F1081"
            Case keys.key050458 : id = "D0001F1082"
            Case keys.key050459 : id = "D0001F1083"
            Case keys.key050460 : id = "D0001F1084"
            Case keys.key050461 : id = "D0001F1085"
            Case keys.key050462 : id = "D0001F1086"
            Case keys.key050463 : id = "D0001F1087"
            Case keys.key050464 : id = "D0001F1088"
            Case keys.key050465 : id = "D0001F1089"
            Case keys.key050466 : id = "D0001F1090"
            Case keys.key050467 : id = "D0001F1091"
            Case keys.key050468 : id = "D0001F1092"
            Case keys.key050469 : id = "D0001F1093"
            Case keys.key050470 : id = "D0001F1094"
            Case keys.key050471 : id = "D0001F1095"
            Case keys.key050472 : id = "D0001F1096"
            Case keys.key050473 : id = "D0001F1097"
            Case keys.key050474 : id = "D0001F1098"
            Case keys.key050475 : id = "D0001F1105"
            Case keys.key050476 : id = "D0001F1106"
            Case keys.key050477 : id = "D0001F1107"
            Case keys.key050478 : id = "D0001F1108"
            Case keys.key050479 : id = "D0001F1109"
            Case keys.key050480 : id = "D0001F1110"
            Case keys.key050481 : id = "D0001F1111"
            Case keys.key050482 : id = "D0001F1112"
            Case keys.key050486 : id = "D0001F1356"
            Case keys.key050499 : id = "D0001F1542"
            Case keys.key050500 : id = "D0001F1543"
            Case keys.key050512 : id = "D0001F1544"
            Case keys.key050513 : id = "D0001F1545"
            Case keys.key050514 : id = "D0001F1546"
            Case keys.key050515 : id = "D0001F1547"
            Case keys.key050516 : id = "D0001F1548"
            Case keys.key050517 : id = "D0001F1549"
            Case keys.key050518 : id = "D0001F1550"
            Case keys.key050519 : id = "D0001F1551"
            Case keys.key050520 : id = "D0001F1552"
            Case keys.key050521 : id = "D0001F1553"
            Case keys.key050522 : id = "D0001F1554"
            Case keys.key050523 : id = "D0001F1555"
            Case keys.key050524 : id = "D0001F1556"
            Case keys.key050525 : id = "D0001F1557"
            Case keys.key050526 : id = "D0001F1558"
            Case keys.key050527 : id = "D0001F1559"
            Case keys.key050528 : id = "D0001F1560"
            Case keys.key050529 : id = "D0001F1561"
            Case keys.key050530 : id = "D0001F1562"
            ' 50485 and 50489 are overridden, while their neighbours in the empty branch below
            ' pass through.
            Case keys.key050485 : id = "D0001F1474"
            Case keys.key050489 : id = "D0001F1475"
            Case keys.key050801 : id = "D0001F1485"
            ' Twenty-four keys between 50483 and 50511 keep their incoming ids through this empty
            ' branch.
            Case keys.key050483, keys.key050484, keys.key050487, keys.key050488, keys.key050490, keys.key050491, keys.key050492, keys.key050493, keys.key050494, keys.key050495, keys.key050496, keys.key050497, keys.key050498, keys.key050501, keys.key050502, keys.key050503, keys.key050504, keys.key050505, keys.key050506, keys.key050507, keys.key050508, keys.key050509, keys.key050510, keys.key050511
                'Symbol Minimize/Maximize is not in the table
        End Select

    End Sub
    ''' <summary>
    ''' Override table with many entries for 20000, 40000 and 50000 keys. It maps 50421 to 50447 to
    ''' the consecutive ids D0001F0865 to D0001F0891, which gives 50425 to 50447 ids the main table
    ''' lacks.
    ''' </summary>
    Private Sub getTextIdByNA(ByRef id As String)
        Select Case _key
            Case keys.key010003 : id = "D0001F0951"
            Case keys.key010004 : id = "D0001F0953"
            Case keys.key020005 : id = "D0001F0960"
            Case keys.key020006 : id = "D0001F0961"
            Case keys.key020007 : id = "D0001F0962"
            ' 20009 and 20010 both get D0001F0963 in this routine.
            Case keys.key020009 : id = "D0001F0963"
            Case keys.key020010 : id = "D0001F0963"
            Case keys.key020011 : id = "D0001F0965"
            Case keys.key020012 : id = "D0001F0966"
            Case keys.key020017 : id = "D0001F0967"
            Case keys.key020018 : id = "D0001F0968"
            Case keys.key020019 : id = "D0001F0970"
            Case keys.key020020 : id = "D0001F0971"
            Case keys.key020023 : id = "D0001F0972"
            Case keys.key020024 : id = "D0001F0973"
            Case keys.key020026 : id = "D0001F0974"
            Case keys.key020027 : id = "D0001F0975"
            Case keys.key020028 : id = "D0001F0976"
            Case keys.key040065 : id = "D0001F0983"
            Case keys.key040066 : id = "D0001F0984"
            Case keys.key040067 : id = "D0001F0985"
            Case keys.key040068 : id = "D0001F0986"
            Case keys.key040101 : id = "D0001F0987"
            Case keys.key040104 : id = "D0001F1393"
            Case keys.key050007 : id = "D0001F0989"
            ' 50008 receives the id the main table gives 50011.
            Case keys.key050008 : id = "D0001F0814"
            Case keys.key050009 : id = "D0001F1594"
            Case keys.key050217 : id = "D0001F0990"
            Case keys.key050218 : id = "D0001F0991"
            Case keys.key050225 : id = "D0001F0992"
            Case keys.key050226 : id = "D0001F0993"
            Case keys.key050421 : id = "D0001F0865"
            Case keys.key050422 : id = "D0001F0866"
            Case keys.key050423 : id = "D0001F0867"
            Case keys.key050424 : id = "D0001F0868"
            Case keys.key050425 : id = "D0001F0869"
            Case keys.key050426 : id = "D0001F0870"
            Case keys.key050427 : id = "D0001F0871"
            Case keys.key050428 : id = "D0001F0872"
            Case keys.key050429 : id = "D0001F0873"
            Case keys.key050430 : id = "D0001F0874"
            Case keys.key050431 : id = "D0001F0875"
            Case keys.key050432 : id = "D0001F0876"
            Case keys.key050433 : id = "D0001F0877"
            Case keys.key050434 : id = "D0001F0878"
            Case keys.key050435 : id = "D0001F0879"
            Case keys.key050436 : id = "D0001F0880"
            Case keys.key050437 : id = "D0001F0881"
            Case keys.key050438 : id = "D0001F0882"
            Case keys.key050439 : id = "D0001F0883"
            Case keys.key050440 : id = "D0001F0884"
            Case keys.key050441 : id = "D0001F0885"
            Case keys.key050442 : id = "D0001F0886"
            Case keys.key050443 : id = "D0001F0887"
            Case keys.key050444 : id = "D0001F0888"
            Case keys.key050445 : id = "D0001F0889"
            Case keys.key050446 : id = "D0001F0890"
            Case keys.key050447 : id = "D0001F0891"
            Case keys.key050491 : id = "D0001F1604"
            Case keys.key050704 : id = "D0001F0996"
            ' Key110008 and Key110010 bind to key110008 and key110010, since case is ignored.
            Case keys.Key110008 : id = "D0001F0997"
            Case keys.Key110010 : id = "D0001F0998"
            ' Eight 20000 keys keep their incoming ids through this empty branch.
            Case keys.key020008, keys.key020013, keys.key020014, keys.key020015, keys.key020016, keys.key020021, keys.key020022, keys.key020025
                'Symbol Minimize/Maximize is not in the table
        End Select

    End Sub


    ''' <summary>
    ''' Override table that matches getTextIdByJP for 10018 to 10029 and 10033, except 10027, which
    ''' gets a different id. It matches getTextIdByEuro for 10018, 10028, 50013, 50423, 50486,
    ''' 50705, 71008 and 110019. Several of its ids are ones the main table already uses for other
    ''' keys.
    ''' </summary>
    Private Sub getTextIdByCarrierEuro(ByRef id As String)
        Select Case _key
            Case keys.key010018 : id = "D0001F1219"
            Case keys.key010019 : id = "D0001F1016"
            Case keys.key010020 : id = "D0001F1017"
            Case keys.key010021 : id = "D0001F1019"
            Case keys.key010022 : id = "D0001F1099"
            Case keys.key010023 : id = "D0001F1100"
            Case keys.key010024 : id = "D0001F1101"
            Case keys.key010025 : id = "D0001F1113"
            Case keys.key010027 : id = "D0001F1184"
            Case keys.key010028 : id = "D0001F1221"
            Case keys.key010029 : id = "D0001F1212"
            Case keys.key010033 : id = "D0001F1272"
            Case keys.key010042 : id = "D0001F1450"
            Case keys.key010043 : id = "D0001F1598"
            Case keys.key010044 : id = "D0001F1497"
            Case keys.key010045 : id = "D0001F1498"
            ' 10046 and 10047 get the ids the main table uses for 10103 and 10104, while 10103 to
            ' 10107 themselves get new ids just below.
            Case keys.key010046 : id = "D0001F1515"
            Case keys.key010047 : id = "D0001F1516"
            Case keys.key010103 : id = "D0001F1599"
            Case keys.key010104 : id = "D0001F1600"
            Case keys.key010105 : id = "D0001F1601"
            Case keys.key010106 : id = "D0001F1602"
            Case keys.key010107 : id = "D0001F1603"
            Case keys.key011001 : id = "D0001F0955"
            Case keys.key011002 : id = "D0001F0956"
            Case keys.key011003 : id = "D0001F0957"
            Case keys.key011006 : id = "D0001F0958"
            Case keys.key020010 : id = "D0001F0964"
            Case keys.key020020 : id = "D0001F0971"
            Case keys.key021009 : id = "D0001F0981"
            Case keys.key021010 : id = "D0001F0982"
            ' 20048, 20049 and 20050 reuse the main-table ids of 20023, 20024 and 20019.
            Case keys.key020048 : id = "D0001F0670"
            Case keys.key020049 : id = "D0001F0671"
            Case keys.key020050
                id = "D0001F0666"
            Case keys.key020053 : id = "D0001F1506"
            Case keys.key020054 : id = "D0001F1507"
            Case keys.key020055 : id = "D0001F1508"
            Case keys.key020056 : id = "D0001F1509"
            Case keys.key020057 : id = "D0001F1510"
            Case keys.key036001 : id = "D0001F1523"
            Case keys.key040104 : id = "D0001F0988"
            Case keys.key050007 : id = "D0001F0814"
            Case keys.key050013 : id = "D0001F1583"
            Case keys.key050423 : id = "D0001F1492"
            Case keys.key050486 : id = "D0001F1356"
            Case keys.key050705 : id = "D0001F1381"
            Case keys.key071008 : id = "D0001F1489"
            Case keys.Key110019 : id = "D0001F1532"
            ' Sixteen keys keep their incoming ids through this empty branch.
            Case keys.key010026, keys.key010030, keys.key010031, keys.key010032, keys.key010034, keys.key010035, keys.key010036, keys.key010037, keys.key010038, keys.key010039, keys.key010040, keys.key010041, keys.key011004, keys.key011005, keys.key020051, keys.key020052
                'Symbol Minimize/Maximize is not in the table
        End Select
    End Sub

    ''' <summary>
    ''' Override table close to getTextIdByCarrierEuro for 10042 to 10045, 11001 to 11003, 20010,
    ''' 21009, 21010 and 40104. It uses D0001F0959 for 11006 instead of D0001F0958 and has an entry
    ''' for 110017 that getTextIdByCarrierEuro lacks.
    ''' </summary>
    Private Sub getTextIdByCarrierME(ByRef id As String)
        Select Case _key
            Case keys.key010004 : id = "D0001F0952"
            Case keys.key010018 : id = "D0001F1219"
            Case keys.key010028 : id = "D0001F1221"
            Case keys.key010042 : id = "D0001F1450"
            Case keys.key010043 : id = "D0001F1598"
            Case keys.key010044 : id = "D0001F1497"
            Case keys.key010045 : id = "D0001F1498"
            Case keys.key011001 : id = "D0001F0955"
            Case keys.key011002 : id = "D0001F0956"
            Case keys.key011003 : id = "D0001F0957"
            Case keys.key011006 : id = "D0001F0959"
            Case keys.key020010 : id = "D0001F0964"
            Case keys.key020019 : id = "D0001F0969"
            Case keys.key020020 : id = "D0001F0971"
            Case keys.key021009 : id = "D0001F0981"
            Case keys.key021010 : id = "D0001F0982"
            Case keys.key040104 : id = "D0001F0988"
            Case keys.key050007 : id = "D0001F0814"
            Case keys.key050008 : id = "D0001F1594"
            ' 50011 gets D0001F1583, the id other routines assign to 50013.
            Case keys.key050011 : id = "D0001F1583"
            Case keys.key050423 : id = "D0001F1492"
            Case keys.key050486 : id = "D0001F1356"
            ' 50511 reuses the main-table id of 30014.
            Case keys.key050511 : id = "D0001F1421"
            Case keys.key050705 : id = "D0001F1381"
            Case keys.Key110017 : id = "D0001F1596"
            ' 11004, 11005, 50009 and 50010 keep their incoming ids through this empty branch.
            Case keys.key011004, keys.key011005, keys.key050009, keys.key050010
                'Symbol Minimize/Maximize is not in the table

        End Select

    End Sub


End Class
