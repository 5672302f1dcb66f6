' Builds a ground-motion attenuation model that, for one period index, site and hypocenter,
' returns a lognormal random variable of acceleration. The constructor registers five user
' parameters (damping, soil class, fault mechanism, Vs30 and a sigma multiplier) and fills the
' period table mvarPeriodo. getAccelerationIndexedPeriod later reads those parameters by name,
' picks one damping column of the coefficient lookups, and sums magnitude, fault, soil and
' log-distance terms in base 10. It then turns that sum into a central value and a natural-log
' dispersion. The read-only properties report the validity ranges, distance type, units and
' residual distribution that go with that result. The constructor must run first, because the
' computation indexes mvarPeriodo and looks up each parameter by the names registered there.
Option Explicit On


Imports Crisis2008.NewAttenuation.DimensionClasses
Imports WELTEZO.RandomFunctions
Imports Crisis2008.Parametros
Imports Crisis2008.Enumeraciones.Enumeraciones

Partial Public Class CauzziFaccioli08SRed
    Inherits Crisis2008.NewAttenuation.AttenuationClasses.BaseAttenuation
    Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel

    ''' <summary>
    ''' Registers the user parameters in mvarParameters and fills the period table. The names used
    ''' here are the same keys the computation looks up, so renaming one side alone breaks the
    ''' lookup.
    ''' </summary>
    Public Sub New()
        mvarUserName = "Empty name" 'Se usa para ponerle nombre en el interface de crisis
        ' One Hashtable is cleared and refilled for each enumerated parameter in turn; its integer
        ' keys are the values the computation later switches on.
        Dim DampVals As New System.Collections.Hashtable
        DampVals.Clear()
        DampVals.Add(0, "5%")
        DampVals.Add(1, "10%")
        DampVals.Add(2, "20%")
        DampVals.Add(3, "30%")
        ' Damping keys 0–3 are later shifted up by one to pick the coefficient column, so the
        ' order of these entries must match the column order of the coefficient lookups.
        Dim parDamping As New Parameters.ParEnumerated(nomParDamping, DampVals, 0, "")
        DampVals.Clear()
        DampVals.Add(0, "Unspecified. In this case, Vs30 applies")
        DampVals.Add(1, "A")
        DampVals.Add(2, "B")
        DampVals.Add(3, "C")
        DampVals.Add(4, "D")
        ' Soil key 0 routes the site term through Vs30; keys 1–4 select the class-specific terms
        ' for A, B, C and D.
        Dim parSoil As New Parameters.ParEnumerated(nomParSoil, DampVals, 0, "")
        DampVals.Clear()
        DampVals.Add(0, "Unspecified")
        DampVals.Add(1, "Normal")
        DampVals.Add(2, "Reverse")
        DampVals.Add(3, "Strike-slip")
        ' Fault key 0 adds no mechanism term; keys 1–3 select one of three mechanism coefficients.
        Dim parFault As New Parameters.ParEnumerated(nomParFault, DampVals, 0, "")
        ' Created with 760 and the pair -1.0E+20, 1.0E+20; the value is only used when the soil
        ' key is 0, inside a base-10 logarithm.
        Dim PdamVs30 As New Parameters.ParPrimitive(nomParVS30, Interfases.TipoParametro.TDouble, 760, -1.0E+20, 1.0E+20, Nothing)
        ' Registered under the literal name "SigmaRed" and created with 1 and the pair 0, 5; the
        ' computation multiplies the natural-log dispersion by its value.
        Dim parSigmaRed As New Parameters.ParPrimitive("SigmaRed", Interfases.TipoParametro.TDouble, 1, CType(0, Double), CType(5, Double), Nothing)
        ' Each parameter is keyed by its own Name, the same constants later passed to
        ' Parameter(...) in the computation.
        mvarParameters.Add(parDamping.Name, parDamping)
        mvarParameters.Add(parSoil.Name, parSoil)
        mvarParameters.Add(parFault.Name, parFault)
        mvarParameters.Add(PdamVs30.Name, PdamVs30)
        mvarParameters.Add(parSigmaRed.Name, parSigmaRed)
        ' ReDim gives indices 0 through NumPeriodo. Index 0 is never assigned and keeps 0, so real
        ' periods start at index 1.
        ReDim mvarPeriodo(NumPeriodo)
        ' Index 1 holds 0.01. From index 2 on, the step is 0.05, so index i holds (i - 1) × 0.05;
        ' for example, index 21 is 1.0 and index 400 is 19.95.
        mvarPeriodo(1) = 1 / 100
        mvarPeriodo(2) = 5 / 100
        mvarPeriodo(3) = 10 / 100
        mvarPeriodo(4) = 15 / 100
        mvarPeriodo(5) = 20 / 100
        mvarPeriodo(6) = 25 / 100
        mvarPeriodo(7) = 30 / 100
        mvarPeriodo(8) = 35 / 100
        mvarPeriodo(9) = 40 / 100
        mvarPeriodo(10) = 45 / 100
        mvarPeriodo(11) = 50 / 100
        mvarPeriodo(12) = 55 / 100
        mvarPeriodo(13) = 60 / 100
        mvarPeriodo(14) = 65 / 100
        mvarPeriodo(15) = 70 / 100
        mvarPeriodo(16) = 75 / 100
        mvarPeriodo(17) = 80 / 100
        mvarPeriodo(18) = 85 / 100
        mvarPeriodo(19) = 90 / 100
        mvarPeriodo(20) = 95 / 100
        mvarPeriodo(21) = 100 / 100
        mvarPeriodo(22) = 105 / 100
        mvarPeriodo(23) = 110 / 100
        mvarPeriodo(24) = 115 / 100
        mvarPeriodo(25) = 120 / 100
        mvarPeriodo(26) = 125 / 100
        mvarPeriodo(27) = 130 / 100
        mvarPeriodo(28) = 135 / 100
        mvarPeriodo(29) = 140 / 100
        mvarPeriodo(30) = 145 / 100
        mvarPeriodo(31) = 150 / 100
        mvarPeriodo(32) = 155 / 100
        mvarPeriodo(33) = 160 / 100
        mvarPeriodo(34) = 165 / 100
        mvarPeriodo(35) = 170 / 100
        mvarPeriodo(36) = 175 / 100
        mvarPeriodo(37) = 180 / 100
        mvarPeriodo(38) = 185 / 100
        mvarPeriodo(39) = 190 / 100
        mvarPeriodo(40) = 195 / 100
        mvarPeriodo(41) = 200 / 100
        mvarPeriodo(42) = 205 / 100
        mvarPeriodo(43) = 210 / 100
        mvarPeriodo(44) = 215 / 100
        mvarPeriodo(45) = 220 / 100
        mvarPeriodo(46) = 225 / 100
        mvarPeriodo(47) = 230 / 100
        mvarPeriodo(48) = 235 / 100
        mvarPeriodo(49) = 240 / 100
        mvarPeriodo(50) = 245 / 100
        mvarPeriodo(51) = 250 / 100
        mvarPeriodo(52) = 255 / 100
        mvarPeriodo(53) = 260 / 100
        mvarPeriodo(54) = 265 / 100
        mvarPeriodo(55) = 270 / 100
        mvarPeriodo(56) = 275 / 100
        mvarPeriodo(57) = 280 / 100
        mvarPeriodo(58) = 285 / 100
        mvarPeriodo(59) = 290 / 100
        mvarPeriodo(60) = 295 / 100
        mvarPeriodo(61) = 300 / 100
        mvarPeriodo(62) = 305 / 100
        mvarPeriodo(63) = 310 / 100
        mvarPeriodo(64) = 315 / 100
        mvarPeriodo(65) = 320 / 100
        mvarPeriodo(66) = 325 / 100
        mvarPeriodo(67) = 330 / 100
        mvarPeriodo(68) = 335 / 100
        mvarPeriodo(69) = 340 / 100
        mvarPeriodo(70) = 345 / 100
        mvarPeriodo(71) = 350 / 100
        mvarPeriodo(72) = 355 / 100
        mvarPeriodo(73) = 360 / 100
        mvarPeriodo(74) = 365 / 100
        mvarPeriodo(75) = 370 / 100
        mvarPeriodo(76) = 375 / 100
        mvarPeriodo(77) = 380 / 100
        mvarPeriodo(78) = 385 / 100
        mvarPeriodo(79) = 390 / 100
        mvarPeriodo(80) = 395 / 100
        mvarPeriodo(81) = 400 / 100
        mvarPeriodo(82) = 405 / 100
        mvarPeriodo(83) = 410 / 100
        mvarPeriodo(84) = 415 / 100
        mvarPeriodo(85) = 420 / 100
        mvarPeriodo(86) = 425 / 100
        mvarPeriodo(87) = 430 / 100
        mvarPeriodo(88) = 435 / 100
        mvarPeriodo(89) = 440 / 100
        mvarPeriodo(90) = 445 / 100
        mvarPeriodo(91) = 450 / 100
        mvarPeriodo(92) = 455 / 100
        mvarPeriodo(93) = 460 / 100
        mvarPeriodo(94) = 465 / 100
        mvarPeriodo(95) = 470 / 100
        mvarPeriodo(96) = 475 / 100
        mvarPeriodo(97) = 480 / 100
        mvarPeriodo(98) = 485 / 100
        mvarPeriodo(99) = 490 / 100
        mvarPeriodo(100) = 495 / 100
        mvarPeriodo(101) = 500 / 100
        mvarPeriodo(102) = 505 / 100
        mvarPeriodo(103) = 510 / 100
        mvarPeriodo(104) = 515 / 100
        mvarPeriodo(105) = 520 / 100
        mvarPeriodo(106) = 525 / 100
        mvarPeriodo(107) = 530 / 100
        mvarPeriodo(108) = 535 / 100
        mvarPeriodo(109) = 540 / 100
        mvarPeriodo(110) = 545 / 100
        mvarPeriodo(111) = 550 / 100
        mvarPeriodo(112) = 555 / 100
        mvarPeriodo(113) = 560 / 100
        mvarPeriodo(114) = 565 / 100
        mvarPeriodo(115) = 570 / 100
        mvarPeriodo(116) = 575 / 100
        mvarPeriodo(117) = 580 / 100
        mvarPeriodo(118) = 585 / 100
        mvarPeriodo(119) = 590 / 100
        mvarPeriodo(120) = 595 / 100
        mvarPeriodo(121) = 600 / 100
        mvarPeriodo(122) = 605 / 100
        mvarPeriodo(123) = 610 / 100
        mvarPeriodo(124) = 615 / 100
        mvarPeriodo(125) = 620 / 100
        mvarPeriodo(126) = 625 / 100
        mvarPeriodo(127) = 630 / 100
        mvarPeriodo(128) = 635 / 100
        mvarPeriodo(129) = 640 / 100
        mvarPeriodo(130) = 645 / 100
        mvarPeriodo(131) = 650 / 100
        mvarPeriodo(132) = 655 / 100
        mvarPeriodo(133) = 660 / 100
        mvarPeriodo(134) = 665 / 100
        mvarPeriodo(135) = 670 / 100
        mvarPeriodo(136) = 675 / 100
        mvarPeriodo(137) = 680 / 100
        mvarPeriodo(138) = 685 / 100
        mvarPeriodo(139) = 690 / 100
        mvarPeriodo(140) = 695 / 100
        mvarPeriodo(141) = 700 / 100
        mvarPeriodo(142) = 705 / 100
        mvarPeriodo(143) = 710 / 100
        mvarPeriodo(144) = 715 / 100
        mvarPeriodo(145) = 720 / 100
        mvarPeriodo(146) = 725 / 100
        mvarPeriodo(147) = 730 / 100
        mvarPeriodo(148) = 735 / 100
        mvarPeriodo(149) = 740 / 100
        mvarPeriodo(150) = 745 / 100
        mvarPeriodo(151) = 750 / 100
        mvarPeriodo(152) = 755 / 100
        mvarPeriodo(153) = 760 / 100
        mvarPeriodo(154) = 765 / 100
        mvarPeriodo(155) = 770 / 100
        mvarPeriodo(156) = 775 / 100
        mvarPeriodo(157) = 780 / 100
        mvarPeriodo(158) = 785 / 100
        mvarPeriodo(159) = 790 / 100
        mvarPeriodo(160) = 795 / 100
        mvarPeriodo(161) = 800 / 100
        mvarPeriodo(162) = 805 / 100
        mvarPeriodo(163) = 810 / 100
        mvarPeriodo(164) = 815 / 100
        mvarPeriodo(165) = 820 / 100
        mvarPeriodo(166) = 825 / 100
        mvarPeriodo(167) = 830 / 100
        mvarPeriodo(168) = 835 / 100
        mvarPeriodo(169) = 840 / 100
        mvarPeriodo(170) = 845 / 100
        mvarPeriodo(171) = 850 / 100
        mvarPeriodo(172) = 855 / 100
        mvarPeriodo(173) = 860 / 100
        mvarPeriodo(174) = 865 / 100
        mvarPeriodo(175) = 870 / 100
        mvarPeriodo(176) = 875 / 100
        mvarPeriodo(177) = 880 / 100
        mvarPeriodo(178) = 885 / 100
        mvarPeriodo(179) = 890 / 100
        mvarPeriodo(180) = 895 / 100
        mvarPeriodo(181) = 900 / 100
        mvarPeriodo(182) = 905 / 100
        mvarPeriodo(183) = 910 / 100
        mvarPeriodo(184) = 915 / 100
        mvarPeriodo(185) = 920 / 100
        mvarPeriodo(186) = 925 / 100
        mvarPeriodo(187) = 930 / 100
        mvarPeriodo(188) = 935 / 100
        mvarPeriodo(189) = 940 / 100
        mvarPeriodo(190) = 945 / 100
        mvarPeriodo(191) = 950 / 100
        mvarPeriodo(192) = 955 / 100
        mvarPeriodo(193) = 960 / 100
        mvarPeriodo(194) = 965 / 100
        mvarPeriodo(195) = 970 / 100
        mvarPeriodo(196) = 975 / 100
        mvarPeriodo(197) = 980 / 100
        mvarPeriodo(198) = 985 / 100
        mvarPeriodo(199) = 990 / 100
        mvarPeriodo(200) = 995 / 100
        mvarPeriodo(201) = 1000 / 100
        mvarPeriodo(202) = 1005 / 100
        mvarPeriodo(203) = 1010 / 100
        mvarPeriodo(204) = 1015 / 100
        mvarPeriodo(205) = 1020 / 100
        mvarPeriodo(206) = 1025 / 100
        mvarPeriodo(207) = 1030 / 100
        mvarPeriodo(208) = 1035 / 100
        mvarPeriodo(209) = 1040 / 100
        mvarPeriodo(210) = 1045 / 100
        mvarPeriodo(211) = 1050 / 100
        mvarPeriodo(212) = 1055 / 100
        mvarPeriodo(213) = 1060 / 100
        mvarPeriodo(214) = 1065 / 100
        mvarPeriodo(215) = 1070 / 100
        mvarPeriodo(216) = 1075 / 100
        mvarPeriodo(217) = 1080 / 100
        mvarPeriodo(218) = 1085 / 100
        mvarPeriodo(219) = 1090 / 100
        mvarPeriodo(220) = 1095 / 100
        mvarPeriodo(221) = 1100 / 100
        mvarPeriodo(222) = 1105 / 100
        mvarPeriodo(223) = 1110 / 100
        mvarPeriodo(224) = 1115 / 100
        mvarPeriodo(225) = 1120 / 100
        mvarPeriodo(226) = 1125 / 100
        mvarPeriodo(227) = 1130 / 100
        mvarPeriodo(228) = 1135 / 100
        mvarPeriodo(229) = 1140 / 100
        mvarPeriodo(230) = 1145 / 100
        mvarPeriodo(231) = 1150 / 100
        mvarPeriodo(232) = 1155 / 100
        mvarPeriodo(233) = 1160 / 100
        mvarPeriodo(234) = 1165 / 100
        mvarPeriodo(235) = 1170 / 100
        mvarPeriodo(236) = 1175 / 100
        mvarPeriodo(237) = 1180 / 100
        mvarPeriodo(238) = 1185 / 100
        mvarPeriodo(239) = 1190 / 100
        mvarPeriodo(240) = 1195 / 100
        mvarPeriodo(241) = 1200 / 100
        mvarPeriodo(242) = 1205 / 100
        mvarPeriodo(243) = 1210 / 100
        mvarPeriodo(244) = 1215 / 100
        mvarPeriodo(245) = 1220 / 100
        mvarPeriodo(246) = 1225 / 100
        mvarPeriodo(247) = 1230 / 100
        mvarPeriodo(248) = 1235 / 100
        mvarPeriodo(249) = 1240 / 100
        mvarPeriodo(250) = 1245 / 100
        mvarPeriodo(251) = 1250 / 100
        mvarPeriodo(252) = 1255 / 100
        mvarPeriodo(253) = 1260 / 100
        mvarPeriodo(254) = 1265 / 100
        mvarPeriodo(255) = 1270 / 100
        mvarPeriodo(256) = 1275 / 100
        mvarPeriodo(257) = 1280 / 100
        mvarPeriodo(258) = 1285 / 100
        mvarPeriodo(259) = 1290 / 100
        mvarPeriodo(260) = 1295 / 100
        mvarPeriodo(261) = 1300 / 100
        mvarPeriodo(262) = 1305 / 100
        mvarPeriodo(263) = 1310 / 100
        mvarPeriodo(264) = 1315 / 100
        mvarPeriodo(265) = 1320 / 100
        mvarPeriodo(266) = 1325 / 100
        mvarPeriodo(267) = 1330 / 100
        mvarPeriodo(268) = 1335 / 100
        mvarPeriodo(269) = 1340 / 100
        mvarPeriodo(270) = 1345 / 100
        mvarPeriodo(271) = 1350 / 100
        mvarPeriodo(272) = 1355 / 100
        mvarPeriodo(273) = 1360 / 100
        mvarPeriodo(274) = 1365 / 100
        mvarPeriodo(275) = 1370 / 100
        mvarPeriodo(276) = 1375 / 100
        mvarPeriodo(277) = 1380 / 100
        mvarPeriodo(278) = 1385 / 100
        mvarPeriodo(279) = 1390 / 100
        mvarPeriodo(280) = 1395 / 100
        mvarPeriodo(281) = 1400 / 100
        mvarPeriodo(282) = 1405 / 100
        mvarPeriodo(283) = 1410 / 100
        mvarPeriodo(284) = 1415 / 100
        mvarPeriodo(285) = 1420 / 100
        mvarPeriodo(286) = 1425 / 100
        mvarPeriodo(287) = 1430 / 100
        mvarPeriodo(288) = 1435 / 100
        mvarPeriodo(289) = 1440 / 100
        mvarPeriodo(290) = 1445 / 100
        mvarPeriodo(291) = 1450 / 100
        mvarPeriodo(292) = 1455 / 100
        mvarPeriodo(293) = 1460 / 100
        mvarPeriodo(294) = 1465 / 100
        mvarPeriodo(295) = 1470 / 100
        mvarPeriodo(296) = 1475 / 100
        mvarPeriodo(297) = 1480 / 100
        mvarPeriodo(298) = 1485 / 100
        mvarPeriodo(299) = 1490 / 100
        mvarPeriodo(300) = 1495 / 100
        mvarPeriodo(301) = 1500 / 100
        mvarPeriodo(302) = 1505 / 100
        mvarPeriodo(303) = 1510 / 100
        mvarPeriodo(304) = 1515 / 100
        mvarPeriodo(305) = 1520 / 100
        mvarPeriodo(306) = 1525 / 100
        mvarPeriodo(307) = 1530 / 100
        mvarPeriodo(308) = 1535 / 100
        mvarPeriodo(309) = 1540 / 100
        mvarPeriodo(310) = 1545 / 100
        mvarPeriodo(311) = 1550 / 100
        mvarPeriodo(312) = 1555 / 100
        mvarPeriodo(313) = 1560 / 100
        mvarPeriodo(314) = 1565 / 100
        mvarPeriodo(315) = 1570 / 100
        mvarPeriodo(316) = 1575 / 100
        mvarPeriodo(317) = 1580 / 100
        mvarPeriodo(318) = 1585 / 100
        mvarPeriodo(319) = 1590 / 100
        mvarPeriodo(320) = 1595 / 100
        mvarPeriodo(321) = 1600 / 100
        mvarPeriodo(322) = 1605 / 100
        mvarPeriodo(323) = 1610 / 100
        mvarPeriodo(324) = 1615 / 100
        mvarPeriodo(325) = 1620 / 100
        mvarPeriodo(326) = 1625 / 100
        mvarPeriodo(327) = 1630 / 100
        mvarPeriodo(328) = 1635 / 100
        mvarPeriodo(329) = 1640 / 100
        mvarPeriodo(330) = 1645 / 100
        mvarPeriodo(331) = 1650 / 100
        mvarPeriodo(332) = 1655 / 100
        mvarPeriodo(333) = 1660 / 100
        mvarPeriodo(334) = 1665 / 100
        mvarPeriodo(335) = 1670 / 100
        mvarPeriodo(336) = 1675 / 100
        mvarPeriodo(337) = 1680 / 100
        mvarPeriodo(338) = 1685 / 100
        mvarPeriodo(339) = 1690 / 100
        mvarPeriodo(340) = 1695 / 100
        mvarPeriodo(341) = 1700 / 100
        mvarPeriodo(342) = 1705 / 100
        mvarPeriodo(343) = 1710 / 100
        mvarPeriodo(344) = 1715 / 100
        mvarPeriodo(345) = 1720 / 100
        mvarPeriodo(346) = 1725 / 100
        mvarPeriodo(347) = 1730 / 100
        mvarPeriodo(348) = 1735 / 100
        mvarPeriodo(349) = 1740 / 100
        mvarPeriodo(350) = 1745 / 100
        mvarPeriodo(351) = 1750 / 100
        mvarPeriodo(352) = 1755 / 100
        mvarPeriodo(353) = 1760 / 100
        mvarPeriodo(354) = 1765 / 100
        mvarPeriodo(355) = 1770 / 100
        mvarPeriodo(356) = 1775 / 100
        mvarPeriodo(357) = 1780 / 100
        mvarPeriodo(358) = 1785 / 100
        mvarPeriodo(359) = 1790 / 100
        mvarPeriodo(360) = 1795 / 100
        mvarPeriodo(361) = 1800 / 100
        mvarPeriodo(362) = 1805 / 100
        mvarPeriodo(363) = 1810 / 100
        mvarPeriodo(364) = 1815 / 100
        mvarPeriodo(365) = 1820 / 100
        mvarPeriodo(366) = 1825 / 100
        mvarPeriodo(367) = 1830 / 100
        mvarPeriodo(368) = 1835 / 100
        mvarPeriodo(369) = 1840 / 100
        mvarPeriodo(370) = 1845 / 100
        mvarPeriodo(371) = 1850 / 100
        mvarPeriodo(372) = 1855 / 100
        mvarPeriodo(373) = 1860 / 100
        mvarPeriodo(374) = 1865 / 100
        mvarPeriodo(375) = 1870 / 100
        mvarPeriodo(376) = 1875 / 100
        mvarPeriodo(377) = 1880 / 100
        mvarPeriodo(378) = 1885 / 100
        mvarPeriodo(379) = 1890 / 100
        mvarPeriodo(380) = 1895 / 100
        mvarPeriodo(381) = 1900 / 100
        mvarPeriodo(382) = 1905 / 100
        mvarPeriodo(383) = 1910 / 100
        mvarPeriodo(384) = 1915 / 100
        mvarPeriodo(385) = 1920 / 100
        mvarPeriodo(386) = 1925 / 100
        mvarPeriodo(387) = 1930 / 100
        mvarPeriodo(388) = 1935 / 100
        mvarPeriodo(389) = 1940 / 100
        mvarPeriodo(390) = 1945 / 100
        mvarPeriodo(391) = 1950 / 100
        mvarPeriodo(392) = 1955 / 100
        mvarPeriodo(393) = 1960 / 100
        mvarPeriodo(394) = 1965 / 100
        mvarPeriodo(395) = 1970 / 100
        mvarPeriodo(396) = 1975 / 100
        mvarPeriodo(397) = 1980 / 100
        mvarPeriodo(398) = 1985 / 100
        mvarPeriodo(399) = 1990 / 100
        mvarPeriodo(400) = 1995 / 100
        ' The last slot is addressed through NumPeriodo rather than a literal, so 20.0 always
        ' lands on the array's upper bound.
        mvarPeriodo(NumPeriodo) = 2000 / 100
    End Sub

    Public ReadOnly Property TectonicRegion() As TectonicRegime Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Active_Shallow_Crustal
        End Get
    End Property

    ''' <summary>
    ''' Must agree with the distance type passed to GetDistance in the computation, which is also
    ''' JyB.
    ''' </summary>
    Public ReadOnly Property DistanceType() As TipoDistancia Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.DistanceType
        Get
            Return TipoDistancia.JyB
        End Get
    End Property

    ''' <summary>
    ''' The distance and magnitude limits here are only reported. getAccelerationIndexedPeriod
    ''' neither clamps nor rejects inputs outside 6–150 or 5.0–7.2.
    ''' </summary>
    Public ReadOnly Property MinimumValidDistance() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
        Get
            Return 6
        End Get
    End Property
    Public ReadOnly Property MaximumValidDistance() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
        Get
            Return 150
        End Get
    End Property
    Public ReadOnly Property MinimumValidMagnitude() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
        Get
            Return 5.0
        End Get
    End Property
    Public ReadOnly Property MaximumValidMagnitude() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
        Get
            Return 7.2
        End Get
    End Property
    Public ReadOnly Property ShortName() As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.ShortName
        Get
            Return "Cauzzi and Faccioli (2008) with sigma reduction"
        End Get
    End Property

    ''' <summary>
    ''' Unit label that goes with the central value from getAccelerationIndexedPeriod.
    ''' </summary>
    Public ReadOnly Property OriginalUnits() As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.OriginalUnits
        Get
            Return "cm/s/s"
        End Get
    End Property

    Public ReadOnly Property BriefDescription() As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.BriefDescription
        Get
            Return "Empirical equations for attenuation of horizontal spectral accelerations for crustal earthquakes in tectonically active zones, worldwide"
        End Get
    End Property

    ''' <summary>
    ''' Matches the Lognormal kind given to the VariableAleatoria built in the computation, whose
    ''' dispersion is in natural-log units.
    ''' </summary>
    Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.ResidualDistribution
        Get
            Return TipoDistribucion.Lognormal
        End Get
    End Property

    ''' <summary>
    ''' Returns a new Acceleration instance on each read.
    ''' </summary>
    Public ReadOnly Property PhysicalDimension() As Crisis2008.NewAttenuation.DimensionClasses.Dimensione Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.PhysicalDimension
        Get
            Return New Crisis2008.NewAttenuation.DimensionClasses.Acceleration
        End Get
    End Property


    ''' <summary>
    ''' Computes the central value and natural-log dispersion for one period index. Damping selects
    ''' coefficient column paramDamping + 1, fault and soil choices add optional terms, and mu is
    ''' the base-10 logarithm before the period scaling. Worked case: at PeriodIndex 21 the period
    ''' is 1.0, so the central value is 10^mu times (2π)², about 39.48 times 10^mu.
    ''' </summary>
    Public Overrides Function getAccelerationIndexedPeriod(ByVal PeriodIndex As Integer, ByVal Site As Crisis.Geometry.PointType, ByVal hypocenter As Crisis2008.Seismicity.Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria
        ' The four values go into variables that are not locals of this function. Each call
        ' overwrites them before use, so values left by an earlier call never reach this
        ' computation.
        paramDamping = Parameter(nomParDamping).Value
        paramSoilType = Parameter(nomParSoil).Value
        paramFaultType = Parameter(nomParFault).Value
        paramVs30 = Parameter(nomParVS30).Value

        ' Source, SOIL and SigmaBase start at 0 because VB initializes Double locals to zero. A
        ' fault code outside 0–3 therefore adds no fault term, and a soil code outside 0–4 leaves
        ' both the site term and SigmaBase at 0, which ends in zero dispersion.
        Dim mu, Source, SOIL, Distancia, SigmaBase, Sigma As Double
        Dim Magnitud As Double = hypocenter.Magnitud
        Dim damp As Integer

        ' Distance is always taken as TipoDistancia.JyB, matching DistanceType. A distance of 0
        ' makes Math.Log10 return negative infinity in mu, so the central value collapses to 0.
        Distancia = hypocenter.GetDistance(Site, TipoDistancia.JyB)
        ' Damping keys 0–3 (5%, 10%, 20%, 30%) become columns 1–4 for every coefficient lookup
        ' below; for example, 20% is key 2 and column 3.
        damp = paramDamping + 1

        ' Code 0 (Unspecified) contributes nothing; codes 1–3 add the Normal, Reverse or
        ' Strike-slip coefficient for this period and damping column.
        Select Case paramFaultType
            Case 0
                Source = 0
            Case 1
                Source = a_N(PeriodIndex, damp)
            Case 2
                Source = a_R(PeriodIndex, damp)
            Case 3
                Source = a_S(PeriodIndex, damp)
        End Select

        ' Each branch sets both the site term and the base sigma, so a new soil class needs both.
        ' Code 0 uses the sigma_TU table; classes A–D use sigma_TM, and class A has a zero site
        ' term.
        Select Case paramSoilType
            Case 0
                ' The site term scales with log10(Vs30 / V_a). If Vs30 equals V_a, the term is 0;
                ' at ten times V_a, it equals b_V. A zero Vs30 gives negative infinity, and a
                ' negative one gives NaN from Math.Log10.
                SOIL = b_V(PeriodIndex, damp) * Math.Log10(paramVs30 / V_a(PeriodIndex, damp))
                SigmaBase = sigma_TU(PeriodIndex, damp)
            Case 1
                SOIL = 0
                SigmaBase = sigma_TM(PeriodIndex, damp)
            Case 2
                SOIL = a_B(PeriodIndex, damp)
                SigmaBase = sigma_TM(PeriodIndex, damp)
            Case 3
                SOIL = a_C(PeriodIndex, damp)
                SigmaBase = sigma_TM(PeriodIndex, damp)
            Case 4
                SOIL = a_D(PeriodIndex, damp)
                SigmaBase = sigma_TM(PeriodIndex, damp)
        End Select

        'estructura general ecuaciones: Log(y)=a+a2M+a3R
        Dim Accel As New WELTEZO.RandomFunctions.VariableAleatoria(TipoDistribucion.Lognormal)
        ' Base-10 log of the median: constant, magnitude term, fault term, site term and the a_3
        ' multiple of log10(distance), all read from the same period index and damping column.
        mu = a_1(PeriodIndex, damp) + a_2(PeriodIndex, damp) * Magnitud + Source + SOIL + a_3(PeriodIndex, damp) * Math.Log10(Distancia)

        'Siempre sigma en log10 de PGA que es la sacada de la tabla. No divido por log10(e)
        If PeriodIndex > 1 Then
            ' From index 2 up, the median is multiplied by (2π/T)², the square of the circular
            ' frequency. For example, index 2 has T = 0.05, so 2π/0.05 ≈ 125.66 and the factor is
            ' about 15791.
            Accel.Central = (10 ^ mu) * ((6.283185308 / (mvarPeriodo(PeriodIndex))) ^ 2)
        Else
            ' Index 1 (period 0.01) and index 0 (period left at 0) skip the period factor and are
            ' scaled by 100 instead. This branch also keeps the zero stored at index 0 out of the
            ' division above.
            Accel.Central = (10 ^ mu) * (100)
        End If

        ' Math.Log(10^SigmaBase) equals SigmaBase × ln 10, turning a base-10 standard deviation
        ' into natural-log units for the lognormal variable. For example, SigmaBase 0.3 gives
        ' about 0.691.
        Sigma = Math.Log(10 ^ SigmaBase)
        ' The multiplier is looked up by the literal "SigmaRed", which must stay equal to the name
        ' given in the constructor. For example, 0.691 × 0.8 ≈ 0.553, while the default of 1
        ' leaves the dispersion unchanged and 0 removes it.
        Sigma = Sigma * Parameter("SigmaRed").Value
        Accel.Dispersion = Sigma
        Return Accel
    End Function


End Class
