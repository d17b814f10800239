''' <summary>
''' Holds integer record-type codes as named constants, grouped by thousands and then by hundreds,
''' so each family of drawing records owns its own numeric block. The class has no state or methods;
''' other code stores or compares these values to tag and recognise records. Every value in the
''' class is distinct, so one code stands for one kind of record.
''' </summary>
Public Class ScadCadLineID
    ''' <summary>
    ''' Codes 1001 to 1010 run with no gaps, so a new code in this family would take 1011, below the
    ''' 1101 block. Because these are Const, each value is compiled into every calling assembly, so
    ''' changing one means rebuilding the callers as well.
    ''' </summary>
    Public Const TjikID As Integer = 1001     '通り芯位置
    Public Const TjikNm As Integer = 1002     '通り芯マーク
    Public Const TitlID As Integer = 1003     '通り芯タイトル線
    Public Const SlinID As Integer = 1004     '従属線
    Public Const SmojID As Integer = 1005     '従属文字
    Public Const HlinID As Integer = 1006     '補助線
    Public Const HlinSl As Integer = 1007     '補助線表示色
    Public Const NlinID As Integer = 1008     '看貫線
    Public Const NlinSl As Integer = 1009     '看貫線表示色
    Public Const TSjkID As Integer = 1010     '通り芯制御線

    ''' <summary>
    ''' The 1101 block has six codes, and its ending digits do not line up with the 1001 block, so
    ''' no code here can be derived from another.
    ''' </summary>
    Public Const LWakID As Integer = 1101
    Public Const LTtlID As Integer = 1102
    Public Const LDanID As Integer = 1103
    Public Const LHopID As Integer = 1104
    Public Const LKinID As Integer = 1105
    Public Const LExpID As Integer = 1106

    ''' <summary>
    ''' The 2000-range blocks reuse suffixes such as Fg, ID, Dn, Sl and Sm at different offsets: Sl
    ''' is 2006 here, 2107 in the next block and 2209 after that. Callers must therefore use the
    ''' names rather than add a fixed step to a block base.
    ''' </summary>
    Public Const KisoFg As Integer = 2001     '基礎外形/新規配置
    Public Const KisoID As Integer = 2002     '基礎外形線種
    Public Const KisoDn As Integer = 2003     '基礎外形表示線種
    Public Const KisoTk As Integer = 2004     '基礎外形符号（杭符号）
    Public Const PileID As Integer = 2005     '杭符号（基礎）
    Public Const KisoSl As Integer = 2006     '基礎伏図表示色
    Public Const KisoSm As Integer = 2007     '基礎伏図表示名称
    Public Const SuteID As Integer = 2008     '杭捨て符号
    Public Const GuriID As Integer = 2009
    Public Const KisoFs As Integer = 2010                 '基礎伏図/符号表示
    ''' <summary>
    ''' Fs comes fourth here (2104) but tenth in the block above (2010), another case where a
    ''' suffix's position is not fixed.
    ''' </summary>
    Public Const RhasFg As Integer = 2101     '連孔外形/新規配置
    Public Const RhasID As Integer = 2102     '連孔外形線種
    Public Const RhasDn As Integer = 2103     '連孔外形表示線種
    Public Const RhasFs As Integer = 2104                 '連孔外形/符号表示
    Public Const RhasTk As Integer = 2105     '連孔外形符号（杭符号）
    Public Const RhasEt As Integer = 2106     '連孔外形離間距離
    Public Const RhasSl As Integer = 2107     '連孔外形表示色
    Public Const RhasSm As Integer = 2108     '連孔外形表示名称
    Public Const RhasPn As Integer = 2109     '連孔外形代表べた基礎符号

    ''' <summary>
    ''' Fx and Fy open this block at 2201 and 2202 instead of an Fg code, the same layout that the
    ''' 2401 and 3101 blocks use.
    ''' </summary>
    Public Const RharFx As Integer = 2201     '連孔片梁配筋/主筋ｱﾝｶｰ芯位置X
    Public Const RharFy As Integer = 2202     '連孔片梁配筋/主筋ｱﾝｶｰ芯位置Y
    Public Const RharID As Integer = 2203     '連孔片梁配筋外形線種
    Public Const RharDn As Integer = 2204     '連孔片梁配筋表示線種
    Public Const RharFs As Integer = 2205                 '連孔片梁配筋/符号表示
    Public Const RharSb As Integer = 2206     '連孔片梁配筋/射影部表示種類
    Public Const RharTk As Integer = 2207     '連孔片梁配筋/符号
    Public Const RharEt As Integer = 2208     '連孔片梁配筋/射影部表示距離
    Public Const RharSl As Integer = 2209     '連孔片梁配筋/表示色
    Public Const RharSm As Integer = 2210     '連孔片梁配筋/表示名称
    Public Const RharPn As Integer = 2211     '連孔片梁配筋/代表材種

    ''' <summary>
    ''' This block has a single Fg code where 2201 has both Fx and Fy, so each shared suffix sits
    ''' one lower: ID is 2302 against 2203, and Sl is 2308 against 2209.
    ''' </summary>
    Public Const RkobFg As Integer = 2301     '連孔小梁配筋外形/新規配置
    Public Const RkobID As Integer = 2302     '連孔小梁配筋外形線種
    Public Const RkobDn As Integer = 2303     '連孔小梁配筋外形表示線種
    Public Const RkobFs As Integer = 2304                 '連孔小梁配筋外形/符号表示
    Public Const RkobSb As Integer = 2305     '連孔小梁配筋/射影部表示種類
    Public Const RkobTk As Integer = 2306     '連孔小梁配筋外形符号（杭符号）
    Public Const RkobEt As Integer = 2307     '連孔小梁配筋外形射影部表示距離
    Public Const RkobSl As Integer = 2308     '連孔小梁配筋外形表示色
    Public Const RkobSm As Integer = 2309     '連孔小梁配筋外形表示名称

    ''' <summary>
    ''' With thirteen codes, 2401 to 2413, this is the longest block. It mixes two name stems, Rkab
    ''' and Rkai, and ends with SlitID.
    ''' </summary>
    Public Const RkabFx As Integer = 2401     '連孔片壁筋配筋/主筋ｱﾝｶｰ芯位置X
    Public Const RkabFy As Integer = 2402     '連孔片壁筋配筋/主筋ｱﾝｶｰ芯位置Y
    Public Const RkabID As Integer = 2403     '連孔片壁筋外形線種
    Public Const RkabDn As Integer = 2404     '連孔片壁筋表示線種
    Public Const RkabFs As Integer = 2405                 '連孔片壁筋/符号表示
    Public Const RkaiID As Integer = 2406     '連孔片配筋代表間符号文字
    Public Const RkabTk As Integer = 2407     '連孔片壁筋符号（杭符号）
    Public Const RkabSl As Integer = 2408     '連孔片壁筋表示色
    Public Const RkabSm As Integer = 2409     '連孔片壁筋表示名称
    Public Const RkaiFg As Integer = 2410     '連孔片配筋代表間
    Public Const RkaiSl As Integer = 2411     '連孔片配筋代表間表示色
    Public Const RkaiSm As Integer = 2412     '連孔片配筋代表間表示名称
    Public Const SlitID As Integer = 2413     '配筋代表間符号リスト

    ''' <summary>
    ''' The 2501 block stops at 2506, the last code in the 2000 range.
    ''' </summary>
    Public Const SlabFg As Integer = 2501     '連孔片スラブ外形/新規配置
    Public Const SlabID As Integer = 2502     '連孔片スラブ外形線種
    Public Const SlabDn As Integer = 2503     '連孔片スラブ外形表示線種
    Public Const SlabFs As Integer = 2504                 '連孔片スラブ外形/符号表示
    Public Const SlabSl As Integer = 2505     '連孔片スラブ外形表示色
    Public Const SlabSm As Integer = 2506     '連孔片スラブ外形表示名称

    ''' <summary>
    ''' The 3000 range restarts the layout at each hundred. Fg opens most of these blocks, but in
    ''' the 3301 block it sits second to last.
    ''' </summary>
    Public Const ShasFg As Integer = 3001     '梁伏図/新規配置
    Public Const ShasID As Integer = 3002     '梁伏図外形線 線種
    Public Const ShasDn As Integer = 3003     '梁伏図外形線 表示線種
    Public Const ShasSl As Integer = 3004     '梁伏図外形線 表示色
    Public Const ShasSm As Integer = 3005     '梁伏図外形線 表示名称

    Public Const SharFx As Integer = 3101     '片梁伏図/主筋ｱﾝｶｰ芯位置X
    Public Const SharFy As Integer = 3102     '片梁伏図/主筋ｱﾝｶｰ芯位置Y
    Public Const SharID As Integer = 3103     '片梁伏図/外形 線種
    Public Const SharDn As Integer = 3104     '片梁伏図/外形 表示線種
    Public Const SharSb As Integer = 3105     '片梁伏図/射影部表示種類
    Public Const SharSl As Integer = 3106     '片梁伏図/表示色
    Public Const SharSm As Integer = 3107     '片梁伏図/表示名称

    Public Const SkobFg As Integer = 3201     '小梁伏図/新規配置
    Public Const SkobID As Integer = 3202     '小梁伏図/外形 線種
    Public Const SkobDn As Integer = 3203     '小梁伏図/外形 表示線種
    Public Const SkobSb As Integer = 3204     '小梁伏図/射影部表示種類
    Public Const SkobSl As Integer = 3205     '小梁伏図/表示色
    Public Const SkobSm As Integer = 3206     '小梁伏図/表示名称

    ''' <summary>
    ''' Fg and Bt come after Sm here (3307 and 3308), whereas the 3401 and 3501 blocks open with Fg
    ''' and put Bt fourth.
    ''' </summary>
    Public Const BracFx As Integer = 3301     'ブレース伏図/主筋ｱﾝｶｰ芯位置X
    Public Const BracFy As Integer = 3302     'ブレース伏図/主筋ｱﾝｶｰ芯位置Y
    Public Const BracID As Integer = 3303     'ブレース伏図/線種
    Public Const BracDn As Integer = 3304     'ブレース伏図/表示線種
    Public Const BracSl As Integer = 3305     'ブレース伏図/表示色
    Public Const BracSm As Integer = 3306     'ブレース伏図/表示名称
    Public Const BracFg As Integer = 3307     'ブレース伏図/新規配置
    Public Const BracBt As Integer = 3308     'ブレース伏図/部材種類移送用 6/24

    Public Const BpltFg As Integer = 3401     'ブレース鉄板伏図/新規配置
    Public Const BpltID As Integer = 3402     'ブレース鉄板伏図/線種
    Public Const BpltDn As Integer = 3403     'ブレース鉄板伏図/表示線種
    Public Const BpltBt As Integer = 3404     'ブレース鉄板伏図/部材種類移送用 6/24
    Public Const BpltSl As Integer = 3405     'ブレース鉄板伏図/表示色
    Public Const BpltSm As Integer = 3406     'ブレース鉄板伏図/表示名称

    Public Const TugiFg As Integer = 3501     '接合部伏図/新規配置
    Public Const TugiID As Integer = 3502     '接合部伏図/線種
    Public Const TugiDn As Integer = 3503     '接合部伏図/表示線種
    Public Const TugiBt As Integer = 3504     '接合部伏図/部材種類移送用 6/24
    Public Const TugiSl As Integer = 3505     '接合部伏図/表示色
    Public Const TugiSm As Integer = 3506     '接合部伏図/表示名称

    Public Const SiguFg As Integer = 3601     'シグマーク/新規配置
    Public Const SiguID As Integer = 3602     'シグマーク/線種
    Public Const SiguDn As Integer = 3603     'シグマーク/表示線種
    Public Const SiguSl As Integer = 3604     'シグマーク/表示色
    Public Const SiguSm As Integer = 3605     'シグマーク/表示名称

    Public Const NemaFg As Integer = 3701     '根巻き/新規配置
    Public Const NemaID As Integer = 3702     '根巻き/線種
    Public Const NemaDn As Integer = 3703     '根巻き/表示線種
    Public Const NemaSl As Integer = 3704     '根巻き/表示色
    Public Const NemaSm As Integer = 3705     '根巻き/表示名称
    Public Const NemaFs As Integer = 3706     '根巻き/符号表示

    ''' <summary>
    ''' The Kisohas codes follow the same suffix order as the 2101 block, so each one equals its
    ''' Rhas counterpart plus 1700 (RhasSl 2107, KisohasSl 3807). No other pair of blocks shares
    ''' this match.
    ''' </summary>
    Public Const KisohasFg As Integer = 3801     '基礎梁/新規配置
    Public Const KisohasID As Integer = 3802     '基礎梁/線種
    Public Const KisohasDn As Integer = 3803     '基礎梁/表示線種
    Public Const KisohasFs As Integer = 3804     '基礎梁/符号表示
    Public Const KisohasTk As Integer = 3805     '基礎梁/符号
    Public Const KisohasEt As Integer = 3806     '基礎梁/射影部表示距離
    Public Const KisohasSl As Integer = 3807     '基礎梁/表示色
    Public Const KisohasSm As Integer = 3808     '基礎梁/表示名称
    Public Const KisohasPn As Integer = 3809     '基礎梁/代表べた基礎符号


    ''' <summary>
    ''' Codes 5001 to 5010 form a separate range that has no structure beyond consecutive numbering.
    ''' </summary>
    Public Const KFgoFF As Integer = 5001
    Public Const KFgoGG As Integer = 5002
    Public Const KFgoSG As Integer = 5003
    Public Const KFgoSS As Integer = 5004
    Public Const KFgoTT As Integer = 5005
    Public Const KFgoFS As Integer = 5006
    Public Const KFgoFG As Integer = 5007     '符号用工作線
    Public Const KFgoCC As Integer = 5008
    Public Const KFgoSC As Integer = 5009
    Public Const KFgoWW As Integer = 5010

#Region "連番拡張レコード種別"
    ''' <summary>
    ''' Within this region the 6000 range splits into blocks at 6101, 6201, 6301 and 6401, and each
    ''' block runs consecutively from its base.
    ''' </summary>
    Public Const LtWkID As Integer = 6101            '<<-- Temp. 
    Public Const LtTtID As Integer = 6102            '通り芯
    Public Const LtItID As Integer = 6103            '（適用なし）
    Public Const LtCnID As Integer = 6104            '範囲囲み枠線－階　など
    Public Const LtSlID As Integer = 6105            '要素単位　など
    Public Const LtSmID As Integer = 6106            '要素単位　など
    Public Const LtStID As Integer = 6107
    Public Const LtGrID As Integer = 6108            'Group data

    Public Const LFDnID As Integer = 6201
    Public Const LFTek1 As Integer = 6202
    Public Const LFTek2 As Integer = 6203
    Public Const LFTek3 As Integer = 6204
    Public Const LFPile As Integer = 6205
    Public Const LFJiku As Integer = 6206

    ''' <summary>
    ''' At ten codes, 6301 to 6310, this is the longest block in the 6000 range.
    ''' </summary>
    Public Const LCDnID As Integer = 6301
    Public Const LCTkID As Integer = 6302
    Public Const LCTek1 As Integer = 6303
    Public Const LCTek2 As Integer = 6304
    Public Const LCSDan As Integer = 6305
    Public Const LCSBan As Integer = 6306
    Public Const LCBpID As Integer = 6307    'ブレース筋形状　6/24
    Public Const LCBpBt As Integer = 6308    'ブレース筋形状移送用　6/24
    Public Const LCNema As Integer = 6309    '根巻き
    Public Const LCSkID As Integer = 6310    '補強筋矩形ID


    Public Const LGDnID As Integer = 6401
    Public Const LGTkID As Integer = 6402
    Public Const LGTek1 As Integer = 6403
    Public Const LGTek2 As Integer = 6404
    Public Const LGTek3 As Integer = 6405
    Public Const LGTek4 As Integer = 6406
    Public Const LGTek5 As Integer = 6407
    Public Const LGSDan As Integer = 6408
    Public Const LGSlab As Integer = 6409
#End Region
#Region "ﾜｰｸレコード-1000以降"
    ''' <summary>
    ''' Work001 through Work010 equal 7000 plus the number in their names, and that rule holds only
    ''' for names of this form.
    ''' </summary>
    Public Const Work001 As Integer = 7001            '杭心領域
    Public Const Work002 As Integer = 7002            '必須入札仕様項目　at 17.01.25
    Public Const Work003 As Integer = 7003        '要素使用宣言レコード
    Public Const Work004 As Integer = 7004
    Public Const Work005 As Integer = 7005
    Public Const Work006 As Integer = 7006
    Public Const Work007 As Integer = 7007        '余長データ
    Public Const Work008 As Integer = 7008            '要素位置ベクトルデータ
    Public Const Work009 As Integer = 7009
    Public Const Work010 As Integer = 7010            '要素グループデータ

#End Region

    ''' <summary>
    ''' These two pairs lie outside every block above: 9999 and 9998 count down from 9999, while
    ''' 8888 and 8889 count up from 8888.
    ''' </summary>
    Public Const YukaFg As Integer = 9999
    Public Const LoclJk As Integer = 9998            'PG application list data 

    Public Const KabgFg As Integer = 8888            '壁外形線
    Public Const KabgLJ As Integer = 8889            '壁芯線
End Class
