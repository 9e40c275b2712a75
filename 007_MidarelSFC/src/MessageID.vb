' Gives each user message a fixed Integer code and tags every member with ValueAttribute from the
' imported framework namespace; a few members pass it a string. Codes are grouped by hundreds: the
' leading digits give the group and the last two give the number within it. The later members
' reuse those codes under other names, or take spare codes from 9001 and 9201 on. Because several
' names share one value, converting a number back to a name can give any of them. A new entry must
' either repeat a code on purpose, as an alias, or take a code no other member uses.
Imports VALRIVIA.Framework.Attribute

''' <summary>消息识别代码
''' <para>分组规则:</para>
''' <para>M0** ：未分组消息</para>
''' <para>0代表分组</para>
''' <para>*代表编号，例如001,002,003</para>
''' <para>M0** ：分组消息，分组*为设置ValueAttribute属性指定</para>
''' <para>0代表分组</para>
''' <para>*代表编号，例如01,02,03</para>
''' </summary>
Public Enum MessageID
    ''' <summary>
    ''' The value is the message number itself, so M001 is 1 and M025 is 25. Each member's value is
    ''' written out, so moving or inserting a line never changes another member's number.
    ''' </summary>
    <ValueAttribute()> M001 = 1
    <ValueAttribute()> M002 = 2
    <ValueAttribute()> M003 = 3
    <ValueAttribute()> M004 = 4
    <ValueAttribute()> M005 = 5
    <ValueAttribute()> M006 = 6
    <ValueAttribute()> M007 = 7
    <ValueAttribute()> M008 = 8
    <ValueAttribute()> M009 = 9
    <ValueAttribute()> M010 = 10
    <ValueAttribute()> M011 = 11
    <ValueAttribute()> M012 = 12
    <ValueAttribute()> M013 = 13
    <ValueAttribute()> M014 = 14
    <ValueAttribute()> M015 = 15
    <ValueAttribute()> M016 = 16
    <ValueAttribute()> M017 = 17
    <ValueAttribute()> M018 = 18
    <ValueAttribute()> M019 = 19
    <ValueAttribute()> M020 = 20
    <ValueAttribute()> M021 = 21
    <ValueAttribute()> M022 = 22
    <ValueAttribute()> M023 = 23
    <ValueAttribute()> M024 = 24
    <ValueAttribute()> M025 = 25

    ''' <summary>
    ''' In group 1 the value is 100 times the group plus the number. For example, M116 is 1 × 100 +
    ''' 16 = 116.
    ''' </summary>
    <ValueAttribute()> M101 = 101
    <ValueAttribute()> M102 = 102
    <ValueAttribute()> M103 = 103
    <ValueAttribute()> M104 = 104
    <ValueAttribute()> M105 = 105
    <ValueAttribute()> M106 = 106
    <ValueAttribute()> M107 = 107
    <ValueAttribute()> M108 = 108
    <ValueAttribute()> M109 = 109
    <ValueAttribute()> M110 = 110
    <ValueAttribute()> M111 = 111
    <ValueAttribute()> M112 = 112
    <ValueAttribute()> M113 = 113
    <ValueAttribute()> M114 = 114
    <ValueAttribute()> M115 = 115
    <ValueAttribute()> M116 = 116

    ''' <summary>
    ''' The 2xx run goes on without a break from 201 to 308, which makes 108 members. M300 to M308
    ''' therefore follow M299 directly instead of starting a separate 3xx block.
    ''' </summary>
    <ValueAttribute()> M201 = 201
    <ValueAttribute()> M202 = 202
    <ValueAttribute()> M203 = 203
    <ValueAttribute()> M204 = 204
    <ValueAttribute()> M205 = 205
    <ValueAttribute()> M206 = 206
    <ValueAttribute()> M207 = 207
    <ValueAttribute()> M208 = 208
    <ValueAttribute()> M209 = 209
    <ValueAttribute()> M210 = 210
    <ValueAttribute()> M211 = 211
    <ValueAttribute()> M212 = 212
    <ValueAttribute()> M213 = 213
    <ValueAttribute()> M214 = 214
    <ValueAttribute()> M215 = 215
    <ValueAttribute()> M216 = 216
    <ValueAttribute()> M217 = 217
    <ValueAttribute()> M218 = 218
    <ValueAttribute()> M219 = 219
    <ValueAttribute()> M220 = 220
    <ValueAttribute()> M221 = 221
    <ValueAttribute()> M222 = 222
    <ValueAttribute()> M223 = 223
    <ValueAttribute()> M224 = 224
    <ValueAttribute()> M225 = 225
    <ValueAttribute()> M226 = 226
    <ValueAttribute()> M227 = 227
    <ValueAttribute()> M228 = 228
    <ValueAttribute()> M229 = 229
    <ValueAttribute()> M230 = 230
    <ValueAttribute()> M231 = 231
    <ValueAttribute()> M232 = 232
    <ValueAttribute()> M233 = 233
    <ValueAttribute()> M234 = 234
    <ValueAttribute()> M235 = 235
    <ValueAttribute()> M236 = 236
    <ValueAttribute()> M237 = 237
    <ValueAttribute()> M238 = 238
    <ValueAttribute()> M239 = 239
    <ValueAttribute()> M240 = 240
    <ValueAttribute()> M241 = 241
    <ValueAttribute()> M242 = 242
    <ValueAttribute()> M243 = 243
    <ValueAttribute()> M244 = 244
    <ValueAttribute()> M245 = 245
    <ValueAttribute()> M246 = 246
    <ValueAttribute()> M247 = 247
    <ValueAttribute()> M248 = 248
    <ValueAttribute()> M249 = 249
    <ValueAttribute()> M250 = 250
    <ValueAttribute()> M251 = 251
    <ValueAttribute()> M252 = 252
    <ValueAttribute()> M253 = 253
    <ValueAttribute()> M254 = 254
    <ValueAttribute()> M255 = 255
    <ValueAttribute()> M256 = 256
    <ValueAttribute()> M257 = 257
    <ValueAttribute()> M258 = 258
    <ValueAttribute()> M259 = 259
    <ValueAttribute()> M260 = 260
    <ValueAttribute()> M261 = 261
    <ValueAttribute()> M262 = 262
    <ValueAttribute()> M263 = 263
    <ValueAttribute()> M264 = 264
    <ValueAttribute()> M265 = 265
    <ValueAttribute()> M266 = 266
    <ValueAttribute()> M267 = 267
    <ValueAttribute()> M268 = 268
    <ValueAttribute()> M269 = 269
    <ValueAttribute()> M270 = 270
    <ValueAttribute()> M271 = 271
    <ValueAttribute()> M272 = 272
    <ValueAttribute()> M273 = 273
    <ValueAttribute()> M274 = 274
    <ValueAttribute()> M275 = 275
    <ValueAttribute()> M276 = 276
    <ValueAttribute()> M277 = 277
    <ValueAttribute()> M278 = 278
    <ValueAttribute()> M279 = 279
    <ValueAttribute()> M280 = 280
    <ValueAttribute()> M281 = 281
    <ValueAttribute()> M282 = 282
    <ValueAttribute()> M283 = 283
    <ValueAttribute()> M284 = 284
    <ValueAttribute()> M285 = 285
    <ValueAttribute()> M286 = 286
    <ValueAttribute()> M287 = 287
    <ValueAttribute()> M288 = 288
    <ValueAttribute()> M289 = 289
    <ValueAttribute()> M290 = 290
    <ValueAttribute()> M291 = 291
    <ValueAttribute()> M292 = 292
    <ValueAttribute()> M293 = 293
    <ValueAttribute()> M294 = 294
    <ValueAttribute()> M295 = 295
    <ValueAttribute()> M296 = 296
    <ValueAttribute()> M297 = 297
    <ValueAttribute()> M298 = 298
    <ValueAttribute()> M299 = 299
    <ValueAttribute()> M300 = 300
    <ValueAttribute()> M301 = 301
    <ValueAttribute()> M302 = 302
    <ValueAttribute()> M303 = 303
    <ValueAttribute()> M304 = 304
    <ValueAttribute()> M305 = 305
    <ValueAttribute()> M306 = 306
    <ValueAttribute()> M307 = 307
    <ValueAttribute()> M308 = 308

    ''' <summary>
    ''' Group 4 has only two messages, 401 and 402.
    ''' </summary>
    <ValueAttribute()> M401 = 401
    <ValueAttribute()> M402 = 402

    ''' <summary>
    ''' Group 5 runs without gaps from 501 to 513.
    ''' </summary>
    <ValueAttribute()> M501 = 501
    <ValueAttribute()> M502 = 502
    <ValueAttribute()> M503 = 503
    <ValueAttribute()> M504 = 504
    <ValueAttribute()> M505 = 505
    <ValueAttribute()> M506 = 506
    <ValueAttribute()> M507 = 507
    <ValueAttribute()> M508 = 508
    <ValueAttribute()> M509 = 509
    <ValueAttribute()> M510 = 510
    <ValueAttribute()> M511 = 511
    <ValueAttribute()> M512 = 512
    <ValueAttribute()> M513 = 513

    ''' <summary>
    ''' Group 6 has a single message.
    ''' </summary>
    <ValueAttribute()> M601 = 601

    ''' <summary>
    ''' The 7xx values form two runs, 701–703 and 710–714, so 704 to 709 belong to no member.
    ''' </summary>
    <ValueAttribute()> M701 = 701
    <ValueAttribute()> M702 = 702
    <ValueAttribute()> M703 = 703

    <ValueAttribute()> M710 = 710
    <ValueAttribute()> M711 = 711
    <ValueAttribute()> M712 = 712
    <ValueAttribute()> M713 = 713
    <ValueAttribute()> M714 = 714

    ''' <summary>
    ''' Group 9 stops at 906. Any name ending in 907 therefore cannot alias a member here.
    ''' </summary>
    <ValueAttribute()> M901 = 901
    <ValueAttribute()> M902 = 902
    <ValueAttribute()> M903 = 903
    <ValueAttribute()> M904 = 904
    <ValueAttribute()> M905 = 905
    <ValueAttribute()> M906 = 906

    ''' <summary>
    ''' From here on the codes have four digits. The first two digits are the group and the last two
    ''' the number, so M1410 is group 14, number 10. No values from 1000 to 1399 are defined.
    ''' </summary>
    <ValueAttribute()> M1401 = 1401
    <ValueAttribute()> M1402 = 1402
    <ValueAttribute()> M1403 = 1403
    <ValueAttribute()> M1404 = 1404
    <ValueAttribute()> M1405 = 1405
    <ValueAttribute()> M1406 = 1406
    <ValueAttribute()> M1407 = 1407
    <ValueAttribute()> M1408 = 1408
    <ValueAttribute()> M1409 = 1409
    <ValueAttribute()> M1410 = 1410

    ''' <summary>
    ''' M1501–M1506 and M1509 pass a string to ValueAttribute, while M1507 and M1508 in the same
    ''' group use the empty form. Each member sets this for itself.
    ''' </summary>
    <ValueAttribute("Connect")> M1501 = 1501
    <ValueAttribute("Backup")> M1502 = 1502
    <ValueAttribute("Upload")> M1503 = 1503
    <ValueAttribute("After")> M1504 = 1504
    <ValueAttribute("Complete")> M1505 = 1505
    <ValueAttribute("Failure")> M1506 = 1506
    <ValueAttribute()> M1507 = 1507
    <ValueAttribute()> M1508 = 1508
    <ValueAttribute("Process")> M1509 = 1509
    ''' <summary>
    ''' No blank line separates M1601 from the 15xx run, but its value of 1601 puts it in group 16.
    ''' </summary>
    <ValueAttribute()> M1601 = 1601

    ''' <summary>
    ''' Group 17 holds two messages.
    ''' </summary>
    <ValueAttribute()> M1701 = 1701
    <ValueAttribute()> M1702 = 1702

    ''' <summary>
    ''' Group 18 runs without gaps from 1801 to 1843.
    ''' </summary>
    <ValueAttribute()> M1801 = 1801
    <ValueAttribute()> M1802 = 1802
    <ValueAttribute()> M1803 = 1803
    <ValueAttribute()> M1804 = 1804
    <ValueAttribute()> M1805 = 1805
    <ValueAttribute()> M1806 = 1806
    <ValueAttribute()> M1807 = 1807
    <ValueAttribute()> M1808 = 1808
    <ValueAttribute()> M1809 = 1809
    <ValueAttribute()> M1810 = 1810
    <ValueAttribute()> M1811 = 1811
    <ValueAttribute()> M1812 = 1812
    <ValueAttribute()> M1813 = 1813
    <ValueAttribute()> M1814 = 1814
    <ValueAttribute()> M1815 = 1815
    <ValueAttribute()> M1816 = 1816
    <ValueAttribute()> M1817 = 1817
    <ValueAttribute()> M1818 = 1818
    <ValueAttribute()> M1819 = 1819
    <ValueAttribute()> M1820 = 1820
    <ValueAttribute()> M1821 = 1821
    <ValueAttribute()> M1822 = 1822
    <ValueAttribute()> M1823 = 1823
    <ValueAttribute()> M1824 = 1824
    <ValueAttribute()> M1825 = 1825
    <ValueAttribute()> M1826 = 1826
    <ValueAttribute()> M1827 = 1827
    <ValueAttribute()> M1828 = 1828
    <ValueAttribute()> M1829 = 1829
    <ValueAttribute()> M1830 = 1830
    <ValueAttribute()> M1831 = 1831
    <ValueAttribute()> M1832 = 1832
    <ValueAttribute()> M1833 = 1833
    <ValueAttribute()> M1834 = 1834
    <ValueAttribute()> M1835 = 1835
    <ValueAttribute()> M1836 = 1836
    <ValueAttribute()> M1837 = 1837
    <ValueAttribute()> M1838 = 1838
    <ValueAttribute()> M1839 = 1839
    <ValueAttribute()> M1840 = 1840
    <ValueAttribute()> M1841 = 1841
    <ValueAttribute()> M1842 = 1842
    ' The multi-remote Excel import's limit on outdoor units in one system (MultiRemoteExcelManager).
    <ValueAttribute()> M1843 = 1843

    ''' <summary>
    ''' The first four 19xx members pass the same kind of string as M1501, M1505 and M1506, with
    ''' "Download" in front (Connect, Complete, Failure). M1902 passes "Downloading". M1905 to M1909
    ''' take no argument.
    ''' </summary>
    <ValueAttribute("DownloadConnect")> M1901 = 1901
    <ValueAttribute("Downloading")> M1902 = 1902
    <ValueAttribute("DownloadComplete")> M1903 = 1903
    <ValueAttribute("DownloadFailure")> M1904 = 1904
    <ValueAttribute()> M1905 = 1905
    <ValueAttribute()> M1906 = 1906
    <ValueAttribute()> M1907 = 1907
    <ValueAttribute()> M1908 = 1908
    <ValueAttribute()> M1909 = 1909

    ''' <summary>
    ''' Group 20 ends at 2013. Later names such as SFC2005, I2007 and E_O2008 alias codes in this
    ''' block, while names ending in 2014 or above fall outside it.
    ''' </summary>
    <ValueAttribute()> M2001 = 2001
    <ValueAttribute()> M2002 = 2002
    <ValueAttribute()> M2003 = 2003
    <ValueAttribute()> M2004 = 2004
    <ValueAttribute()> M2005 = 2005
    <ValueAttribute()> M2006 = 2006
    <ValueAttribute()> M2007 = 2007
    <ValueAttribute()> M2008 = 2008
    <ValueAttribute()> M2009 = 2009
    <ValueAttribute()> M2010 = 2010
    <ValueAttribute()> M2011 = 2011
    <ValueAttribute()> M2012 = 2012
    <ValueAttribute()> M2013 = 2013

    <ValueAttribute()> M2101 = 2101
    <ValueAttribute()> M2102 = 2102

    ''' <summary>
    ''' SYSTEMERR2203 and E2206, further down, share values with M2203 and M2206.
    ''' </summary>
    <ValueAttribute()> M2201 = 2201
    <ValueAttribute()> M2202 = 2202
    <ValueAttribute()> M2203 = 2203
    <ValueAttribute()> M2204 = 2204
    <ValueAttribute()> M2205 = 2205
    <ValueAttribute()> M2206 = 2206

    ''' <summary>
    ''' Group 23 stops at 2306. For that reason the E_SFC23xx names further down receive spare 90xx
    ''' codes instead of their own digits.
    ''' </summary>
    <ValueAttribute()> M2301 = 2301
    <ValueAttribute()> M2302 = 2302
    <ValueAttribute()> M2303 = 2303
    <ValueAttribute()> M2304 = 2304
    <ValueAttribute()> M2305 = 2305
    <ValueAttribute()> M2306 = 2306

    ''' <summary>
    ''' The blank line between 2409 and 2410 only splits the group visually; the values run straight
    ''' from 2401 to 2413. I2401, E2402 to E2404, QCNC2408, QCNC2410 and I2411 alias members of this
    ''' run.
    ''' </summary>
    <ValueAttribute()> M2401 = 2401
    <ValueAttribute()> M2402 = 2402
    <ValueAttribute()> M2403 = 2403
    <ValueAttribute()> M2404 = 2404
    <ValueAttribute()> M2405 = 2405
    <ValueAttribute()> M2406 = 2406
    <ValueAttribute()> M2407 = 2407
    <ValueAttribute()> M2408 = 2408
    <ValueAttribute()> M2409 = 2409

    <ValueAttribute()> M2410 = 2410
    <ValueAttribute()> M2411 = 2411
    <ValueAttribute()> M2412 = 2412
    <ValueAttribute()> M2413 = 2413

    ''' <summary>
    ''' Group 25 runs without gaps from 2501 to 2542.
    ''' </summary>
    <ValueAttribute()> M2501 = 2501
    <ValueAttribute()> M2502 = 2502
    <ValueAttribute()> M2503 = 2503
    <ValueAttribute()> M2504 = 2504
    <ValueAttribute()> M2505 = 2505
    <ValueAttribute()> M2506 = 2506
    <ValueAttribute()> M2507 = 2507
    <ValueAttribute()> M2508 = 2508
    <ValueAttribute()> M2509 = 2509
    <ValueAttribute()> M2510 = 2510
    <ValueAttribute()> M2511 = 2511
    <ValueAttribute()> M2512 = 2512
    <ValueAttribute()> M2513 = 2513
    <ValueAttribute()> M2514 = 2514
    <ValueAttribute()> M2515 = 2515
    <ValueAttribute()> M2516 = 2516
    <ValueAttribute()> M2517 = 2517
    <ValueAttribute()> M2518 = 2518
    <ValueAttribute()> M2519 = 2519
    <ValueAttribute()> M2520 = 2520
    <ValueAttribute()> M2521 = 2521
    <ValueAttribute()> M2522 = 2522
    <ValueAttribute()> M2523 = 2523
    <ValueAttribute()> M2524 = 2524
    <ValueAttribute()> M2525 = 2525
    <ValueAttribute()> M2526 = 2526
    <ValueAttribute()> M2527 = 2527
    <ValueAttribute()> M2528 = 2528
    <ValueAttribute()> M2529 = 2529
    <ValueAttribute()> M2530 = 2530
    <ValueAttribute()> M2531 = 2531
    <ValueAttribute()> M2532 = 2532
    <ValueAttribute()> M2533 = 2533
    <ValueAttribute()> M2534 = 2534
    <ValueAttribute()> M2535 = 2535
    <ValueAttribute()> M2536 = 2536
    <ValueAttribute()> M2537 = 2537
    <ValueAttribute()> M2538 = 2538
    <ValueAttribute()> M2539 = 2539
    <ValueAttribute()> M2540 = 2540
    <ValueAttribute()> M2541 = 2541
    <ValueAttribute()> M2542 = 2542

    ''' <summary>
    ''' Group 26 runs without gaps from 2601 to 2665, the longest four-digit block.
    ''' </summary>
    <ValueAttribute()> M2601 = 2601
    <ValueAttribute()> M2602 = 2602
    <ValueAttribute()> M2603 = 2603
    <ValueAttribute()> M2604 = 2604
    <ValueAttribute()> M2605 = 2605
    <ValueAttribute()> M2606 = 2606
    <ValueAttribute()> M2607 = 2607
    <ValueAttribute()> M2608 = 2608
    <ValueAttribute()> M2609 = 2609
    <ValueAttribute()> M2610 = 2610
    <ValueAttribute()> M2611 = 2611
    <ValueAttribute()> M2612 = 2612
    <ValueAttribute()> M2613 = 2613
    <ValueAttribute()> M2614 = 2614
    <ValueAttribute()> M2615 = 2615
    <ValueAttribute()> M2616 = 2616
    <ValueAttribute()> M2617 = 2617
    <ValueAttribute()> M2618 = 2618
    <ValueAttribute()> M2619 = 2619
    <ValueAttribute()> M2620 = 2620
    <ValueAttribute()> M2621 = 2621
    <ValueAttribute()> M2622 = 2622
    <ValueAttribute()> M2623 = 2623
    <ValueAttribute()> M2624 = 2624
    <ValueAttribute()> M2625 = 2625
    <ValueAttribute()> M2626 = 2626
    <ValueAttribute()> M2627 = 2627
    <ValueAttribute()> M2628 = 2628
    <ValueAttribute()> M2629 = 2629
    <ValueAttribute()> M2630 = 2630
    <ValueAttribute()> M2631 = 2631
    <ValueAttribute()> M2632 = 2632
    <ValueAttribute()> M2633 = 2633
    <ValueAttribute()> M2634 = 2634
    <ValueAttribute()> M2635 = 2635
    <ValueAttribute()> M2636 = 2636
    <ValueAttribute()> M2637 = 2637
    <ValueAttribute()> M2638 = 2638
    <ValueAttribute()> M2639 = 2639
    <ValueAttribute()> M2640 = 2640
    <ValueAttribute()> M2641 = 2641
    <ValueAttribute()> M2642 = 2642
    <ValueAttribute()> M2643 = 2643
    <ValueAttribute()> M2644 = 2644
    <ValueAttribute()> M2645 = 2645
    <ValueAttribute()> M2646 = 2646
    <ValueAttribute()> M2647 = 2647
    <ValueAttribute()> M2648 = 2648
    <ValueAttribute()> M2649 = 2649
    <ValueAttribute()> M2650 = 2650
    <ValueAttribute()> M2651 = 2651
    <ValueAttribute()> M2652 = 2652
    <ValueAttribute()> M2653 = 2653
    <ValueAttribute()> M2654 = 2654
    <ValueAttribute()> M2655 = 2655
    <ValueAttribute()> M2656 = 2656
    <ValueAttribute()> M2657 = 2657
    <ValueAttribute()> M2658 = 2658
    <ValueAttribute()> M2659 = 2659
    <ValueAttribute()> M2660 = 2660
    <ValueAttribute()> M2661 = 2661
    <ValueAttribute()> M2662 = 2662
    <ValueAttribute()> M2663 = 2663
    <ValueAttribute()> M2664 = 2664
    <ValueAttribute()> M2665 = 2665

    ''' <summary>
    ''' At 2710 this is the highest grouped code. Every value above it belongs to the alias names.
    ''' </summary>
    <ValueAttribute()> M2701 = 2701
    <ValueAttribute()> M2702 = 2702
    <ValueAttribute()> M2703 = 2703
    <ValueAttribute()> M2704 = 2704
    <ValueAttribute()> M2705 = 2705
    <ValueAttribute()> M2706 = 2706
    <ValueAttribute()> M2707 = 2707
    <ValueAttribute()> M2708 = 2708
    <ValueAttribute()> M2709 = 2709
    <ValueAttribute()> M2710 = 2710

    ' Names used by 006 (the engineer-file tool and the model-list editor). Where the name ends in
    ' a message number that this enum holds, that number is the value; other names take free values
    ' from 9001 on.
    <ValueAttribute()> AI276 = 276
    ''' <summary>
    ''' The leading zeros in the name's digits are dropped, giving 8. C00000008 and M008 are then
    ''' the same value, so MessageID.C00000008 = MessageID.M008 is True. Converting CType(8,
    ''' MessageID) to a string may produce either name, because .NET does not say which of several
    ''' equal-valued names it returns.
    ''' </summary>
    <ValueAttribute()> C00000008 = 8
    <ValueAttribute()> CSFC_FILE_ERROR_001 = 1
    <ValueAttribute()> CSFC_FILE_ERROR_011 = 11
    ''' <summary>
    ''' CSFC_USER_ERROR_002 and CSFC_USER_QUESTION_002 both equal 2, and so does M002. In a Select
    ''' Case over MessageID with these as separate Case branches, only the first matching branch
    ''' ever runs.
    ''' </summary>
    <ValueAttribute()> CSFC_USER_ERROR_002 = 2
    <ValueAttribute()> CSFC_USER_QUESTION_002 = 2
    ''' <summary>
    ''' Only the final 001 decides the value, giving 1 rather than 10.
    ''' </summary>
    <ValueAttribute()> Common_Extensions__010__10__001 = 1
    <ValueAttribute()> E00000001 = 1
    <ValueAttribute()> E00000002 = 2
    <ValueAttribute()> E00208 = 208
    <ValueAttribute()> E00284 = 284
    <ValueAttribute()> E00288 = 288
    <ValueAttribute()> E00292 = 292
    <ValueAttribute()> E2206 = 2206
    <ValueAttribute()> E2402 = 2402
    <ValueAttribute()> E2403 = 2403
    <ValueAttribute()> E2404 = 2404
    <ValueAttribute()> EI286 = 286
    <ValueAttribute()> ES207 = 207
    <ValueAttribute()> ES214 = 214
    <ValueAttribute()> ES218 = 218
    ''' <summary>
    ''' In these four names the last number sets the value and the earlier ones are ignored.
    ''' ET104_I070_Q286 is 286, ET155_I154_E276 is 276, ET232_I225_E247 is 247 and ET233_I226_E218
    ''' is 218.
    ''' </summary>
    <ValueAttribute()> ET104_I070_Q286 = 286
    <ValueAttribute()> ET155_I154_E276 = 276
    <ValueAttribute()> ET232_I225_E247 = 247
    <ValueAttribute()> ET233_I226_E218 = 218
    ''' <summary>
    ''' Only the digits after the O count, giving 2008 and 2009, both inside group 20.
    ''' </summary>
    <ValueAttribute()> E_O2008 = 2008
    <ValueAttribute()> E_O2009 = 2009
    <ValueAttribute()> Error0101 = 101
    <ValueAttribute()> I00209 = 209
    <ValueAttribute()> I00214 = 214
    <ValueAttribute()> I00218 = 218
    <ValueAttribute()> I00222 = 222
    <ValueAttribute()> I00229 = 229
    <ValueAttribute()> I00234 = 234
    <ValueAttribute()> I00263 = 263
    <ValueAttribute()> I00266 = 266
    <ValueAttribute()> I00293 = 293
    <ValueAttribute()> I00297 = 297
    ''' <summary>
    ''' The leading zero is dropped, giving 2003. I2007 below, written without a zero, lands in the
    ''' same group.
    ''' </summary>
    <ValueAttribute()> I02003 = 2003
    <ValueAttribute()> I2007 = 2007
    <ValueAttribute()> I2401 = 2401
    <ValueAttribute()> I2411 = 2411
    <ValueAttribute()> Information0205 = 205
    ''' <summary>
    ''' The four padded digits are read as a number: MNo0001 is 1, MNo0006 is 6, MNo0273 is 273 and
    ''' MNo0902 is 902.
    ''' </summary>
    <ValueAttribute()> MNo0001 = 1
    <ValueAttribute()> MNo0006 = 6
    <ValueAttribute()> MNo0273 = 273
    <ValueAttribute()> MNo0902 = 902
    <ValueAttribute()> N00245 = 245
    <ValueAttribute()> Q201 = 201
    <ValueAttribute()> QCNC2408 = 2408
    <ValueAttribute()> QCNC2410 = 2410
    <ValueAttribute()> QST279 = 279
    <ValueAttribute()> SFC006 = 6
    <ValueAttribute()> SFC0262 = 262
    <ValueAttribute()> SFC0269 = 269
    ''' <summary>
    ''' The digits after the underscore set the value. SFC0_0262 and SFC0262 are both 262, so each
    ''' equals the other and M262.
    ''' </summary>
    <ValueAttribute()> SFC0_0201 = 201
    <ValueAttribute()> SFC0_0238 = 238
    <ValueAttribute()> SFC0_0262 = 262
    <ValueAttribute()> SFC0_0905 = 905
    <ValueAttribute()> SFC2005 = 2005
    <ValueAttribute()> SFC210 = 210
    <ValueAttribute()> SFC214 = 214
    <ValueAttribute()> SFC215 = 215
    ''' <summary>
    ''' This name takes the 2203 at its end and becomes an alias of M2203.
    ''' </summary>
    <ValueAttribute()> SYSTEMERR2203 = 2203
    <ValueAttribute()> W0231 = 231
    <ValueAttribute()> W0238 = 238
    <ValueAttribute()> W0289 = 289
    <ValueAttribute()> W2006 = 2006
    <ValueAttribute()> WI201 = 201
    <ValueAttribute()> WNG208 = 208
    <ValueAttribute()> WNG214 = 214
    <ValueAttribute()> WNG219 = 219
    <ValueAttribute()> WNG235 = 235
    <ValueAttribute()> WNG241 = 241
    <ValueAttribute()> WNG246 = 246
    <ValueAttribute()> WNG249 = 249
    <ValueAttribute()> WNG250 = 250
    <ValueAttribute()> WNG278 = 278
    <ValueAttribute()> WNG281 = 281
    <ValueAttribute()> WNG284 = 284
    <ValueAttribute()> WNG290 = 290
    <ValueAttribute()> WNG293 = 293
    <ValueAttribute()> WNG294 = 294
    <ValueAttribute()> WNG298 = 298
    <ValueAttribute()> WNG905 = 905
    ''' <summary>
    ''' W_214 is one of six names with the value 214, together with M214, ES214, I00214, SFC214 and
    ''' WNG214. A number-to-name lookup for 214 can return any of the six.
    ''' </summary>
    <ValueAttribute()> W_214 = 214
    ''' <summary>
    ''' This name takes the 001 in the middle of it, giving 1, the same value as M001.
    ''' </summary>
    <ValueAttribute()> brefore001aCheckDigit = 1
    ' Names used by 006's grid views (history, address), taking free values from 9201 on.
    <ValueAttribute()> システム機種名 = 9201
    <ValueAttribute()> タッチスクリーン = 9202
    <ValueAttribute()> 存在しない入出力シート指定_MSG = 9203
    <ValueAttribute()> 画像モニタ = 9204
    <ValueAttribute()> 頭文字操作卓遠隔リレー制御装置の同区分_同アドレスは設定済みです = 9205
    ''' <summary>
    ''' The spare-code run starts here and climbs one by one up to ZoneNameColumnHeader at 9102. A
    ''' value in this run has no link to any digits in the name; for example, E_SFC2318 is 9023
    ''' because 2318 is not a member. The codes from 9103 to 9200 stay unused before the grid-view
    ''' run at 9201.
    ''' </summary>
    <ValueAttribute()> AutoNumberingLimit = 9001
    <ValueAttribute()> CanNotOpenTemplate = 9002
    <ValueAttribute()> CheckServerSameIPAddress = 9003
    <ValueAttribute()> CheckWarningDataLostForChanging = 9004
    <ValueAttribute()> ConfirmDelete = 9005
    <ValueAttribute()> ConfirmDeleteRow = 9006
    <ValueAttribute()> ConfirmOrderAndNumberChanged = 9007
    <ValueAttribute()> Confirm_ChangeEntryLanguage = 9008
    <ValueAttribute()> Confirm_DetailSettingSave = 9009
    <ValueAttribute()> Confirm_DeviceObjectDefaultUse = 9010
    <ValueAttribute()> Confirm_EventPriorityChange = 9011
    <ValueAttribute()> Confirm_ObjectNameNotset = 9012
    <ValueAttribute()> Confirm_PeakcutConditionChange = 9013
    <ValueAttribute()> Confirm_SimpleSettingRelease = 9014
    <ValueAttribute()> Confirm_SimpleSettingSave = 9015
    <ValueAttribute()> Confirm_TouchController128GroupSetting = 9016
    <ValueAttribute()> DeteteRow = 9017
    <ValueAttribute()> DigitalIO = 9018
    <ValueAttribute()> DuplicateIPAddress = 9019
    <ValueAttribute()> DuplicationName = 9020
    ''' <summary>
    ''' Group 20 ends at 2013, so 2016 is not a member and the name gets the spare code 9021.
    ''' </summary>
    <ValueAttribute()> ERA2016 = 9021
    <ValueAttribute()> EXCEPTION_MESSAGE = 9022
    <ValueAttribute()> E_SFC2318 = 9023
    <ValueAttribute()> E_SFC2319 = 9024
    <ValueAttribute()> E_SFC2375 = 9025
    <ValueAttribute()> E_SFC2381 = 9026
    <ValueAttribute()> E_SFC2382 = 9027
    <ValueAttribute()> E_SFC2801 = 9028
    <ValueAttribute()> EnergyMonitoring = 9029
    <ValueAttribute()> Error0309 = 9030
    <ValueAttribute()> Error0310 = 9031
    <ValueAttribute()> I02018 = 9032
    <ValueAttribute()> I02019 = 9033
    <ValueAttribute()> I2014 = 9034
    <ValueAttribute()> I2015 = 9035
    <ValueAttribute()> ID2600 = 2600
    <ValueAttribute()> I_SFC1203 = 9037
    <ValueAttribute()> I_SFC1210 = 9038
    <ValueAttribute()> I_SFC1280 = 9039
    <ValueAttribute()> I_SFC1299 = 9040
    <ValueAttribute()> IndoorEntry = 9041
    <ValueAttribute()> InfoOfCreateTenant = 9042
    <ValueAttribute()> InputBlank = 9043
    <ValueAttribute()> InvalidBACnetAddressConvertionToolVersin = 9044
    <ValueAttribute()> InvalidInputValue = 9045
    <ValueAttribute()> LoadSettingFileFailed = 9046
    <ValueAttribute()> MESSAGE_DEC_BEWARE_INDOOR_INFO_LESS_THAN = 9047
    <ValueAttribute()> MESSAGE_DEC_ERR_DUPLICATE_NO = 9048
    <ValueAttribute()> MESSAGE_DEC_ERR_INDOOR_INFO_LESS_THAN = 9049
    <ValueAttribute()> MESSAGE_DEC_ERR_INVALID_CHAR = 9050
    <ValueAttribute()> MESSAGE_DEC_ERR_INVALID_CONTACTS_CHAR = 9051
    <ValueAttribute()> MESSAGE_DEC_ERR_NOT_SUPPORT_CHARACTER = 9052
    <ValueAttribute()> MESSAGE_DEC_ERR_OVERLAPPING = 9053
    <ValueAttribute()> MESSAGE_DEC_ERR_REQUIERED = 9054
    <ValueAttribute()> MESSAGE_DEC_ERR_SELECTE_REQUIRED_MONTHLY_REPORT_TENANTE = 9055
    ''' <summary>
    ''' Unlike MNo0001 above, which takes 1, this name gets the spare code 9056 because 2018 is
    ''' beyond the end of group 20.
    ''' </summary>
    <ValueAttribute()> MNo2018 = 9056
    <ValueAttribute()> MNo2019 = 9057
    <ValueAttribute()> MNo2025 = 9058
    <ValueAttribute()> MNo2026 = 9059
    <ValueAttribute()> Master = 9060
    <ValueAttribute()> MasterName = 9061
    <ValueAttribute()> ModelTreeDefaultName = 9062
    <ValueAttribute()> ModelTreeIndoorName = 9063
    <ValueAttribute()> ModelTreeOutdoorName = 9064
    <ValueAttribute()> NameIsDuplicated = 9065
    <ValueAttribute()> NoSelectedName = 9066
    <ValueAttribute()> NotSupportFunctionName = 9067
    <ValueAttribute()> NumberOfUnitInfo = 9068
    <ValueAttribute()> NumberingError = 9069
    <ValueAttribute()> OutdoorEntry = 9070
    <ValueAttribute()> OverMaxUnitLevel = 9071
    <ValueAttribute()> ParenthesizedInverterOnly = 9072
    <ValueAttribute()> Q2175 = 9073
    <ValueAttribute()> Q_DeleteLine = 9074
    <ValueAttribute()> Q_OutdoorConfirmable = 9075
    <ValueAttribute()> RE041 = 9076
    <ValueAttribute()> RE160 = 9077
    <ValueAttribute()> RegistrationLimitExceeded = 9078
    <ValueAttribute()> SF10036 = 9079
    <ValueAttribute()> SFC029 = 9080
    <ValueAttribute()> SFC1201 = 9081
    <ValueAttribute()> SFC1216 = 9082
    <ValueAttribute()> SFC1270 = 9083
    <ValueAttribute()> SFCUI10113 = 9084
    <ValueAttribute()> TCJC = 9085
    <ValueAttribute()> TITLE_MODEL = 9086
    <ValueAttribute()> Tcs = 9087
    <ValueAttribute()> U_MultiRemoteNoNotAvailable = 9088
    <ValueAttribute()> W2023 = 9089
    <ValueAttribute()> WNG2017 = 9090
    <ValueAttribute()> WNG2020 = 9091
    <ValueAttribute()> WNG2021 = 9092
    <ValueAttribute()> WNG2022 = 9093
    <ValueAttribute()> WNG2024 = 9094
    <ValueAttribute()> WNG2028 = 9095
    <ValueAttribute()> WNG2029 = 9096
    ''' <summary>
    ''' Group 9 ends at 906, so this name gets 9097 instead of 907.
    ''' </summary>
    <ValueAttribute()> WNG907 = 9097
    <ValueAttribute()> W_OutDoorConnectedRange = 9098
    <ValueAttribute()> W_OutdoorOutOfMaxSetting = 9099
    <ValueAttribute()> W_SFC2391 = 9100
    <ValueAttribute()> W_UnitNameError = 9101
    ''' <summary>
    ''' This is the highest value in the spare-code run. The next free number after it is 9103.
    ''' </summary>
    <ValueAttribute()> ZoneNameColumnHeader = 9102

End Enum
