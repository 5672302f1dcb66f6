Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.NewAttenuation.Parameters
Imports WELTEZO.RandomFunctions
Imports CrisisSpectral = Crisis2008.NewAttenuation

Namespace AttenuationClasses

    Partial Public Class CauzziFaccioli08
        Inherits BaseAttenuation
        Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel

        ''' <summary>
        ''' Sets up the four parameters that getAcceleration reads on every call and fills the
        ''' period table that SacaPeriodosInterpolacion searches. getAcceleration fetches the
        ''' parameters through the same nom constants passed to each constructor here, so a renamed
        ''' constant must change in both places.
        ''' </summary>
        Public Sub New()
            ' VB requires the base constructor call first. The Add calls below write into
            ' mvarParameters and the ReDim writes into mvarPeriodo, and neither is declared in
            ' this class.
            MyBase.New()
            ' Default label for the instance. Nothing in this class reads it back.
            mvarUserName = "Empty name"

            '****************************************************
            ' DECLARAMOS LOS PARÁMETROS
            '****************************************************
            Dim objectList As New System.Collections.Hashtable

            ' The table is new at this point, so this Clear has no effect. It matches the Clear
            ' that comes before each of the other two lists.
            objectList.Clear()
            ' The damping key is the stored value. The default key 0 is 5% damping, which SacaAcel
            ' turns into coefficient column 1.
            objectList.Add(0, "5%")
            objectList.Add(1, "10%")
            objectList.Add(2, "20%")
            objectList.Add(3, "30%")
            ' Keys 0–3 become coefficient columns 1–4 through tdamping in SacaAcel.
            Dim ParDamping As New ParEnumerated(nomParDamping, objectList, 0)

            ' The same Hashtable is filled again. Without this Clear, Add(0, ...) would throw
            ' ArgumentException, because Hashtable rejects a duplicate key and key 0 is still
            ' present from the damping list.
            objectList.Clear()
            objectList.Add(0, "Unspecified. In this case, Vs30 applies")
            objectList.Add(1, "A")
            objectList.Add(2, "B")
            objectList.Add(3, "C")
            objectList.Add(4, "D")
            ' Key 0 switches SacaAcel to the Vs30 term. Keys 1–4 ignore Vs30 and use the class
            ' coefficients.
            Dim ParSoil As New ParEnumerated(nomParSoil, objectList, 0)

            ' Clearing again keeps the soil keys 0–4 out of the fault list. Otherwise Add(0,
            ' "Unspecified") would fail on the existing key 0.
            objectList.Clear()
            objectList.Add(0, "Unspecified")
            objectList.Add(1, "Normal")
            objectList.Add(2, "Reverse")
            objectList.Add(3, "Strike-slip")
            ' The default key 0 gives SacaAcel an F_M of 0. Keys 1, 2 and 3 pick the normal,
            ' reverse and strike-slip tables.
            Dim ParFault As New ParEnumerated(nomParFault, objectList, 0)

            ' The default is 760. It is only read when the soil type is 0.
            Dim ParVS30 As New ParPrimitive(nomParVS30, TipoParametro.TDouble, 760, -1.0E+20, 1.0E+20)

            ' All four parameters are stored under their own Name. getAcceleration reads them by
            ' name, not by position, so the order of these adds carries no meaning for the model.
            mvarParameters.Add(ParDamping.Name, ParDamping)
            mvarParameters.Add(ParSoil.Name, ParSoil)
            mvarParameters.Add(ParFault.Name, ParFault)
            mvarParameters.Add(ParVS30.Name, ParVS30)

            ' PERIODOS

            ReDim mvarPeriodo(NumPeriodo)

            ' Row 1 is 0.01 s. Rows 2–401 run from 0.05 s to 20.0 s in 0.05 s steps, so row n
            ' holds 0.05 × (n − 1); for example, row 21 is 1.0 s.
            mvarPeriodo(1) = 0.01
            ' The step from 0.01 s to 0.05 s is the only uneven gap. The rest of the table grows
            ' by 0.05 s. getAcceleration evaluates the model at the two rows PeriodoMenor and
            ' PeriodoMayor and blends them, so the table is kept in increasing order.
            mvarPeriodo(2) = 0.05
            mvarPeriodo(3) = 0.1
            mvarPeriodo(4) = 0.15
            mvarPeriodo(5) = 0.2
            mvarPeriodo(6) = 0.25
            mvarPeriodo(7) = 0.3
            mvarPeriodo(8) = 0.35
            mvarPeriodo(9) = 0.4
            mvarPeriodo(10) = 0.45
            mvarPeriodo(11) = 0.5
            mvarPeriodo(12) = 0.55
            mvarPeriodo(13) = 0.6
            mvarPeriodo(14) = 0.65
            mvarPeriodo(15) = 0.7
            mvarPeriodo(16) = 0.75
            mvarPeriodo(17) = 0.8
            mvarPeriodo(18) = 0.85
            mvarPeriodo(19) = 0.9
            mvarPeriodo(20) = 0.95
            ' SacaAcel uses this 1.0 s row in its worked ω² example. The factor there is
            ' (2π/1.0)², about 39.48.
            mvarPeriodo(21) = 1.0
            mvarPeriodo(22) = 1.05
            mvarPeriodo(23) = 1.1
            mvarPeriodo(24) = 1.15
            mvarPeriodo(25) = 1.2
            mvarPeriodo(26) = 1.25
            mvarPeriodo(27) = 1.3
            mvarPeriodo(28) = 1.35
            mvarPeriodo(29) = 1.4
            mvarPeriodo(30) = 1.45
            mvarPeriodo(31) = 1.5
            mvarPeriodo(32) = 1.55
            mvarPeriodo(33) = 1.6
            mvarPeriodo(34) = 1.65
            mvarPeriodo(35) = 1.7
            mvarPeriodo(36) = 1.75
            mvarPeriodo(37) = 1.8
            mvarPeriodo(38) = 1.85
            mvarPeriodo(39) = 1.9
            mvarPeriodo(40) = 1.95
            mvarPeriodo(41) = 2.0
            mvarPeriodo(42) = 2.05
            mvarPeriodo(43) = 2.1
            mvarPeriodo(44) = 2.15
            mvarPeriodo(45) = 2.2
            mvarPeriodo(46) = 2.25
            mvarPeriodo(47) = 2.3
            mvarPeriodo(48) = 2.35
            mvarPeriodo(49) = 2.4
            mvarPeriodo(50) = 2.45
            mvarPeriodo(51) = 2.5
            mvarPeriodo(52) = 2.55
            mvarPeriodo(53) = 2.6
            mvarPeriodo(54) = 2.65
            mvarPeriodo(55) = 2.7
            mvarPeriodo(56) = 2.75
            mvarPeriodo(57) = 2.8
            mvarPeriodo(58) = 2.85
            mvarPeriodo(59) = 2.9
            mvarPeriodo(60) = 2.95
            mvarPeriodo(61) = 3.0
            mvarPeriodo(62) = 3.05
            mvarPeriodo(63) = 3.1
            mvarPeriodo(64) = 3.15
            mvarPeriodo(65) = 3.2
            mvarPeriodo(66) = 3.25
            mvarPeriodo(67) = 3.3
            mvarPeriodo(68) = 3.35
            mvarPeriodo(69) = 3.4
            mvarPeriodo(70) = 3.45
            mvarPeriodo(71) = 3.5
            mvarPeriodo(72) = 3.55
            mvarPeriodo(73) = 3.6
            mvarPeriodo(74) = 3.65
            mvarPeriodo(75) = 3.7
            mvarPeriodo(76) = 3.75
            mvarPeriodo(77) = 3.8
            mvarPeriodo(78) = 3.85
            mvarPeriodo(79) = 3.9
            mvarPeriodo(80) = 3.95
            mvarPeriodo(81) = 4.0
            mvarPeriodo(82) = 4.05
            mvarPeriodo(83) = 4.1
            mvarPeriodo(84) = 4.15
            mvarPeriodo(85) = 4.2
            mvarPeriodo(86) = 4.25
            mvarPeriodo(87) = 4.3
            mvarPeriodo(88) = 4.35
            mvarPeriodo(89) = 4.4
            mvarPeriodo(90) = 4.45
            mvarPeriodo(91) = 4.5
            mvarPeriodo(92) = 4.55
            mvarPeriodo(93) = 4.6
            mvarPeriodo(94) = 4.65
            mvarPeriodo(95) = 4.7
            mvarPeriodo(96) = 4.75
            mvarPeriodo(97) = 4.8
            mvarPeriodo(98) = 4.85
            mvarPeriodo(99) = 4.9
            mvarPeriodo(100) = 4.95
            mvarPeriodo(101) = 5.0
            mvarPeriodo(102) = 5.05
            mvarPeriodo(103) = 5.1
            mvarPeriodo(104) = 5.15
            mvarPeriodo(105) = 5.2
            mvarPeriodo(106) = 5.25
            mvarPeriodo(107) = 5.3
            mvarPeriodo(108) = 5.35
            mvarPeriodo(109) = 5.4
            mvarPeriodo(110) = 5.45
            mvarPeriodo(111) = 5.5
            mvarPeriodo(112) = 5.55
            mvarPeriodo(113) = 5.6
            mvarPeriodo(114) = 5.65
            mvarPeriodo(115) = 5.7
            mvarPeriodo(116) = 5.75
            mvarPeriodo(117) = 5.8
            mvarPeriodo(118) = 5.85
            mvarPeriodo(119) = 5.9
            mvarPeriodo(120) = 5.95
            mvarPeriodo(121) = 6.0
            mvarPeriodo(122) = 6.05
            mvarPeriodo(123) = 6.1
            mvarPeriodo(124) = 6.15
            mvarPeriodo(125) = 6.2
            mvarPeriodo(126) = 6.25
            mvarPeriodo(127) = 6.3
            mvarPeriodo(128) = 6.35
            mvarPeriodo(129) = 6.4
            mvarPeriodo(130) = 6.45
            mvarPeriodo(131) = 6.5
            mvarPeriodo(132) = 6.55
            mvarPeriodo(133) = 6.6
            mvarPeriodo(134) = 6.65
            mvarPeriodo(135) = 6.7
            mvarPeriodo(136) = 6.75
            mvarPeriodo(137) = 6.8
            mvarPeriodo(138) = 6.85
            mvarPeriodo(139) = 6.9
            mvarPeriodo(140) = 6.95
            mvarPeriodo(141) = 7.0
            mvarPeriodo(142) = 7.05
            mvarPeriodo(143) = 7.1
            mvarPeriodo(144) = 7.15
            mvarPeriodo(145) = 7.2
            mvarPeriodo(146) = 7.25
            mvarPeriodo(147) = 7.3
            mvarPeriodo(148) = 7.35
            mvarPeriodo(149) = 7.4
            mvarPeriodo(150) = 7.45
            mvarPeriodo(151) = 7.5
            mvarPeriodo(152) = 7.55
            mvarPeriodo(153) = 7.6
            mvarPeriodo(154) = 7.65
            mvarPeriodo(155) = 7.7
            mvarPeriodo(156) = 7.75
            mvarPeriodo(157) = 7.8
            mvarPeriodo(158) = 7.85
            mvarPeriodo(159) = 7.9
            mvarPeriodo(160) = 7.95
            mvarPeriodo(161) = 8.0
            mvarPeriodo(162) = 8.05
            mvarPeriodo(163) = 8.1
            mvarPeriodo(164) = 8.15
            mvarPeriodo(165) = 8.2
            mvarPeriodo(166) = 8.25
            mvarPeriodo(167) = 8.3
            mvarPeriodo(168) = 8.35
            mvarPeriodo(169) = 8.4
            mvarPeriodo(170) = 8.45
            mvarPeriodo(171) = 8.5
            mvarPeriodo(172) = 8.55
            mvarPeriodo(173) = 8.6
            mvarPeriodo(174) = 8.65
            mvarPeriodo(175) = 8.7
            mvarPeriodo(176) = 8.75
            mvarPeriodo(177) = 8.8
            mvarPeriodo(178) = 8.85
            mvarPeriodo(179) = 8.9
            mvarPeriodo(180) = 8.95
            mvarPeriodo(181) = 9.0
            mvarPeriodo(182) = 9.05
            mvarPeriodo(183) = 9.1
            mvarPeriodo(184) = 9.15
            mvarPeriodo(185) = 9.2
            mvarPeriodo(186) = 9.25
            mvarPeriodo(187) = 9.3
            mvarPeriodo(188) = 9.35
            mvarPeriodo(189) = 9.4
            mvarPeriodo(190) = 9.45
            mvarPeriodo(191) = 9.5
            mvarPeriodo(192) = 9.55
            mvarPeriodo(193) = 9.6
            mvarPeriodo(194) = 9.65
            mvarPeriodo(195) = 9.7
            mvarPeriodo(196) = 9.75
            mvarPeriodo(197) = 9.8
            mvarPeriodo(198) = 9.85
            mvarPeriodo(199) = 9.9
            mvarPeriodo(200) = 9.95
            mvarPeriodo(201) = 10.0
            mvarPeriodo(202) = 10.05
            mvarPeriodo(203) = 10.1
            mvarPeriodo(204) = 10.15
            mvarPeriodo(205) = 10.2
            mvarPeriodo(206) = 10.25
            mvarPeriodo(207) = 10.3
            mvarPeriodo(208) = 10.35
            mvarPeriodo(209) = 10.4
            mvarPeriodo(210) = 10.45
            mvarPeriodo(211) = 10.5
            mvarPeriodo(212) = 10.55
            mvarPeriodo(213) = 10.6
            mvarPeriodo(214) = 10.65
            mvarPeriodo(215) = 10.7
            mvarPeriodo(216) = 10.75
            mvarPeriodo(217) = 10.8
            mvarPeriodo(218) = 10.85
            mvarPeriodo(219) = 10.9
            mvarPeriodo(220) = 10.95
            mvarPeriodo(221) = 11.0
            mvarPeriodo(222) = 11.05
            mvarPeriodo(223) = 11.1
            mvarPeriodo(224) = 11.15
            mvarPeriodo(225) = 11.2
            mvarPeriodo(226) = 11.25
            mvarPeriodo(227) = 11.3
            mvarPeriodo(228) = 11.35
            mvarPeriodo(229) = 11.4
            mvarPeriodo(230) = 11.45
            mvarPeriodo(231) = 11.5
            mvarPeriodo(232) = 11.55
            mvarPeriodo(233) = 11.6
            mvarPeriodo(234) = 11.65
            mvarPeriodo(235) = 11.7
            mvarPeriodo(236) = 11.75
            mvarPeriodo(237) = 11.8
            mvarPeriodo(238) = 11.85
            mvarPeriodo(239) = 11.9
            mvarPeriodo(240) = 11.95
            mvarPeriodo(241) = 12.0
            mvarPeriodo(242) = 12.05
            mvarPeriodo(243) = 12.1
            mvarPeriodo(244) = 12.15
            mvarPeriodo(245) = 12.2
            mvarPeriodo(246) = 12.25
            mvarPeriodo(247) = 12.3
            mvarPeriodo(248) = 12.35
            mvarPeriodo(249) = 12.4
            mvarPeriodo(250) = 12.45
            mvarPeriodo(251) = 12.5
            mvarPeriodo(252) = 12.55
            mvarPeriodo(253) = 12.6
            mvarPeriodo(254) = 12.65
            mvarPeriodo(255) = 12.7
            mvarPeriodo(256) = 12.75
            mvarPeriodo(257) = 12.8
            mvarPeriodo(258) = 12.85
            mvarPeriodo(259) = 12.9
            mvarPeriodo(260) = 12.95
            mvarPeriodo(261) = 13.0
            mvarPeriodo(262) = 13.05
            mvarPeriodo(263) = 13.1
            mvarPeriodo(264) = 13.15
            mvarPeriodo(265) = 13.2
            mvarPeriodo(266) = 13.25
            mvarPeriodo(267) = 13.3
            mvarPeriodo(268) = 13.35
            mvarPeriodo(269) = 13.4
            mvarPeriodo(270) = 13.45
            mvarPeriodo(271) = 13.5
            mvarPeriodo(272) = 13.55
            mvarPeriodo(273) = 13.6
            mvarPeriodo(274) = 13.65
            mvarPeriodo(275) = 13.7
            mvarPeriodo(276) = 13.75
            mvarPeriodo(277) = 13.8
            mvarPeriodo(278) = 13.85
            mvarPeriodo(279) = 13.9
            mvarPeriodo(280) = 13.95
            mvarPeriodo(281) = 14.0
            mvarPeriodo(282) = 14.05
            mvarPeriodo(283) = 14.1
            mvarPeriodo(284) = 14.15
            mvarPeriodo(285) = 14.2
            mvarPeriodo(286) = 14.25
            mvarPeriodo(287) = 14.3
            mvarPeriodo(288) = 14.35
            mvarPeriodo(289) = 14.4
            mvarPeriodo(290) = 14.45
            mvarPeriodo(291) = 14.5
            mvarPeriodo(292) = 14.55
            mvarPeriodo(293) = 14.6
            mvarPeriodo(294) = 14.65
            mvarPeriodo(295) = 14.7
            mvarPeriodo(296) = 14.75
            mvarPeriodo(297) = 14.8
            mvarPeriodo(298) = 14.85
            mvarPeriodo(299) = 14.9
            mvarPeriodo(300) = 14.95
            mvarPeriodo(301) = 15.0
            mvarPeriodo(302) = 15.05
            mvarPeriodo(303) = 15.1
            mvarPeriodo(304) = 15.15
            mvarPeriodo(305) = 15.2
            mvarPeriodo(306) = 15.25
            mvarPeriodo(307) = 15.3
            mvarPeriodo(308) = 15.35
            mvarPeriodo(309) = 15.4
            mvarPeriodo(310) = 15.45
            mvarPeriodo(311) = 15.5
            mvarPeriodo(312) = 15.55
            mvarPeriodo(313) = 15.6
            mvarPeriodo(314) = 15.65
            mvarPeriodo(315) = 15.7
            mvarPeriodo(316) = 15.75
            mvarPeriodo(317) = 15.8
            mvarPeriodo(318) = 15.85
            mvarPeriodo(319) = 15.9
            mvarPeriodo(320) = 15.95
            mvarPeriodo(321) = 16.0
            mvarPeriodo(322) = 16.05
            mvarPeriodo(323) = 16.1
            mvarPeriodo(324) = 16.15
            mvarPeriodo(325) = 16.2
            mvarPeriodo(326) = 16.25
            mvarPeriodo(327) = 16.3
            mvarPeriodo(328) = 16.35
            mvarPeriodo(329) = 16.4
            mvarPeriodo(330) = 16.45
            mvarPeriodo(331) = 16.5
            mvarPeriodo(332) = 16.55
            mvarPeriodo(333) = 16.6
            mvarPeriodo(334) = 16.65
            mvarPeriodo(335) = 16.7
            mvarPeriodo(336) = 16.75
            mvarPeriodo(337) = 16.8
            mvarPeriodo(338) = 16.85
            mvarPeriodo(339) = 16.9
            mvarPeriodo(340) = 16.95
            mvarPeriodo(341) = 17.0
            mvarPeriodo(342) = 17.05
            mvarPeriodo(343) = 17.1
            mvarPeriodo(344) = 17.15
            mvarPeriodo(345) = 17.2
            mvarPeriodo(346) = 17.25
            mvarPeriodo(347) = 17.3
            mvarPeriodo(348) = 17.35
            mvarPeriodo(349) = 17.4
            mvarPeriodo(350) = 17.45
            mvarPeriodo(351) = 17.5
            mvarPeriodo(352) = 17.55
            mvarPeriodo(353) = 17.6
            mvarPeriodo(354) = 17.65
            mvarPeriodo(355) = 17.7
            mvarPeriodo(356) = 17.75
            mvarPeriodo(357) = 17.8
            mvarPeriodo(358) = 17.85
            mvarPeriodo(359) = 17.9
            mvarPeriodo(360) = 17.95
            mvarPeriodo(361) = 18.0
            mvarPeriodo(362) = 18.05
            mvarPeriodo(363) = 18.1
            mvarPeriodo(364) = 18.15
            mvarPeriodo(365) = 18.2
            mvarPeriodo(366) = 18.25
            mvarPeriodo(367) = 18.3
            mvarPeriodo(368) = 18.35
            mvarPeriodo(369) = 18.4
            mvarPeriodo(370) = 18.45
            mvarPeriodo(371) = 18.5
            mvarPeriodo(372) = 18.55
            mvarPeriodo(373) = 18.6
            mvarPeriodo(374) = 18.65
            mvarPeriodo(375) = 18.7
            mvarPeriodo(376) = 18.75
            mvarPeriodo(377) = 18.8
            mvarPeriodo(378) = 18.85
            mvarPeriodo(379) = 18.9
            mvarPeriodo(380) = 18.95
            mvarPeriodo(381) = 19.0
            mvarPeriodo(382) = 19.05
            mvarPeriodo(383) = 19.1
            mvarPeriodo(384) = 19.15
            mvarPeriodo(385) = 19.2
            mvarPeriodo(386) = 19.25
            mvarPeriodo(387) = 19.3
            mvarPeriodo(388) = 19.35
            mvarPeriodo(389) = 19.4
            mvarPeriodo(390) = 19.45
            mvarPeriodo(391) = 19.5
            mvarPeriodo(392) = 19.55
            mvarPeriodo(393) = 19.6
            mvarPeriodo(394) = 19.65
            mvarPeriodo(395) = 19.7
            mvarPeriodo(396) = 19.75
            mvarPeriodo(397) = 19.8
            mvarPeriodo(398) = 19.85
            mvarPeriodo(399) = 19.9
            mvarPeriodo(400) = 19.95
            ' This row is indexed through NumPeriodo, the same bound the ReDim uses, so 20.0 s
            ' lands in the final slot. The literal rows 1 to 400 above take that bound to be 401.
            mvarPeriodo(NumPeriodo) = 20.0

        End Sub

        ''' <summary>
        ''' The regime is fixed. It does not depend on the site, the hypocenter or any parameter
        ''' value.
        ''' </summary>
        Public ReadOnly Property TectonicRegion() As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements CrisisSpectral.AttenuationInterfaces.IAttenuationModel.TectonicRegion
            Get
                ' Every instance reports the same crustal regime, whatever damping, soil or fault
                ' values have been chosen.
                Return Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime.Active_Shallow_Crustal
            End Get
        End Property

        ''' <summary>
        ''' SacaAcel always computes Rjb, so this must stay Rjb.
        ''' </summary>
        Public ReadOnly Property DistanceType() As Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia Implements CrisisSpectral.AttenuationInterfaces.IAttenuationModel.DistanceType
            Get
                Return Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia.JyB
            End Get
        End Property

        ''' <summary>
        ''' Returns a lognormal variable. Its Central is the interpolated median converted to output
        ''' units, and its Dispersion comes from the natural-log sigma that SacaAcel computes for
        ''' the two rows. Trunca applies the caller's sigma truncation last.
        ''' </summary>
        Public Function getAcceleration(ByVal Period As Double, ByVal Site As Crisis.Geometry.PointType, ByVal SiteInDegrees As Crisis.Geometry.PointType, ByVal hypocenter As Crisis2008.Seismicity.Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria Implements CrisisSpectral.AttenuationInterfaces.IAttenuationModel.getAcceleration

            '****************************************************
            ' SACAMOS EL DAMPING
            '****************************************************
            paramDamping = Parameter(nomParDamping).Value
            ' SacaAcel reads these fields, so they must be set before it runs. They are reloaded
            ' on every call, so a parameter change applies from the next call on.
            paramSoilType = Parameter(nomParSoil).Value
            ' The fault type selects the F_M term in SacaAcel. Keys outside 0–3 fall through to an
            ' F_M of 0.
            paramFaultType = Parameter(nomParFault).Value
            ' Vs30 is loaded on every call, even though SacaAcel reads it only when the soil type
            ' is 0.
            paramVs30 = Parameter(nomParVS30).Value
            '****************************************************

            Dim PeriodoMenor, PeriodoMayor As Integer
            ' Both values come only from the SacaPeriodosInterpolacion call and are passed
            ' unchanged to InterExtraPolate. Nothing else in this method reads them.
            Dim TransitionPeriod, TransitionWeigth As Double

            ' SigmaTruncation and UnitsCoefficient are read once, so the division and the
            ' truncation below use the same values within one call.
            Dim ValorTrunca = SigmaTruncation
            Dim Conversion = UnitsCoefficient

            ' In VB, each variable named in this Dim gets its own New instance. All three are
            ' replaced later by the results of SacaAcel and InterExtraPolate.
            Dim Acel1, Acel2, SaSalida As New VariableAleatoria(TipoDistribucion.LogNormal)
            ' Period need not be a tabulated value. The model is evaluated at rows PeriodoMenor
            ' and PeriodoMayor, and InterExtraPolate combines the two results using
            ' TransitionPeriod and TransitionWeigth.
            Call SacaPeriodosInterpolacion(Period, TransitionPeriod, TransitionWeigth, PeriodoMenor, PeriodoMayor)
            'pasamos con Log Log y sin coeficientesmalos

            Acel1 = SacaAcel(PeriodoMenor, Site, hypocenter)
            ' The second evaluation repeats the distance and magnitude work with only the row
            ' index changed. The two results therefore differ only by the coefficients of each row
            ' and by each row's ω² or fixed scaling.
            Acel2 = SacaAcel(PeriodoMayor, Site, hypocenter)
            ' Argument order matters: the period asked for, the lower-row result,
            ' TransitionPeriod, the upper-row result, then TransitionWeigth, all as filled by
            ' SacaPeriodosInterpolacion.
            SaSalida = InterExtraPolate(Period, Acel1, TransitionPeriod, Acel2, TransitionWeigth)
            ' SacaAcel returns cm/s/s, as OriginalUnits reports. Dividing by UnitsCoefficient
            ' converts to the output units before truncation.
            SaSalida.Central = SaSalida.Central / Conversion
            ' Tipo is set again so the value passed to Trunca is lognormal, whatever
            ' InterExtraPolate returned.
            SaSalida.Tipo = TipoDistribucion.LogNormal
            'sin coeficientes malos
            Return Trunca(SaSalida, ValorTrunca)

        End Function

        ''' <summary>
        ''' This and the other valid-range properties only report bounds. Nothing in this class
        ''' checks distance or magnitude against them.
        ''' </summary>
        Public ReadOnly Property MinimumValidDistance() As Double Implements CrisisSpectral.AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
            Get
                ' This distance is the Joyner–Boore value reported by DistanceType. It is the same
                ' Rjb that SacaAcel computes.
                Return 6.0
            End Get
        End Property

        ''' <summary>
        ''' The upper distance bound, 150, is paired with the lower bound of 6. Like the lower
        ''' bound, nothing in this class compares a computed Rjb with it.
        ''' </summary>
        Public ReadOnly Property MaximumValidDistance() As Double Implements CrisisSpectral.AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
            Get
                Return 150.0
            End Get
        End Property

        Public ReadOnly Property MinimumValidMagnitude() As Double Implements CrisisSpectral.AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
            Get
                ' Both magnitude bounds refer to hypocenter.Magnitud. That value enters the log10
                ' sum linearly through a_2, so values outside 5.0–7.2 still give a finite result.
                Return 5.0
            End Get
        End Property

        Public ReadOnly Property MaximumValidMagnitude() As Double Implements CrisisSpectral.AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
            Get
                ' The upper magnitude limit is 7.2. SacaAcel does not clamp M_w to it.
                Return 7.2
            End Get
        End Property

        Public ReadOnly Property ShortName() As String Implements CrisisSpectral.AttenuationInterfaces.IAttenuationModel.ShortName
            Get
                ' The label returned for this model. It does not affect any computation.
                Return "Cauzzi and Faccioli (2008)"
            End Get
        End Property

        Public ReadOnly Property OriginalUnits() As String Implements CrisisSpectral.AttenuationInterfaces.IAttenuationModel.OriginalUnits
            Get
                ' SacaAcel yields medians in these units. getAcceleration then divides by
                ' UnitsCoefficient, so the two must describe the same starting unit.
                Return "cm/s/s"
            End Get
        End Property

        Public ReadOnly Property BriefDescription() As String Implements CrisisSpectral.AttenuationInterfaces.IAttenuationModel.BriefDescription
            Get
                ' Fixed descriptive text. It is not read by any method in this class.
                Return "Empirical equations for attenuation of horizontal spectral accelerations for crustal earthquakes in tectonically active zones, worldwide"
            End Get
        End Property

        Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements CrisisSpectral.AttenuationInterfaces.IAttenuationModel.ResidualDistribution
            Get
                ' This matches the LogNormal type that SacaAcel and getAcceleration put on every
                ' variable they return.
                Return TipoDistribucion.LogNormal
            End Get
        End Property

        Public ReadOnly Property PhysicalDimension() As Dimensione Implements CrisisSpectral.AttenuationInterfaces.IAttenuationModel.PhysicalDimension
            Get
                ' A new Acceleration object is created on each read of this property.
                Return New Acceleration()
            End Get
        End Property

        ''' <summary>
        ''' Evaluates the model at one tabulated row. Here NumPeriodo is the row index into
        ''' mvarPeriodo and the coefficient tables, and it hides the class constant of the same
        ''' name. The damping, soil, fault and Vs30 fields must already be loaded by
        ''' getAcceleration.
        ''' </summary>
        Private Function SacaAcel(ByVal NumPeriodo As Integer, ByVal Site As Crisis.Geometry.PointType, hypocenter As Crisis2008.Seismicity.Hypocenter) As VariableAleatoria
            ' mu gets the same natural-log dispersion that is later stored in Salida.Dispersion.
            Dim mu As Double
            ' Magnitude is read directly, with no conversion. It is used once, multiplied by the
            ' a_2 coefficient for the row and damping column.
            Dim M_w As Double = hypocenter.Magnitud
            ' Distance is requested as Rjb to match DistanceType; the two must change together.
            Dim R_jb As Double = hypocenter.GetDistance(Site, Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia.JyB)

            ' The damping parameter stores keys 0–3 (5%, 10%, 20%, 30%), while the coefficient
            ' tables use columns 1–4, hence the +1.
            Dim tdamping As Integer = paramDamping + 1

            ' Numeric locals start at 0 in VB. That is why a fault or soil value matching no Case
            ' leaves F_M, G or Sigma at 0 instead of failing.
            Dim Sigma As Double
            Dim G As Double
            Dim F_M As Double

            ' A fault type outside 0–3 matches no case and leaves F_M at 0, the same result as
            ' Unspecified.
            Select Case paramFaultType

                ' Unspecified faulting adds nothing to the log10 sum, so the median comes from the
                ' other terms alone.
                Case 0 ' no se ha especificado
                    F_M = 0

                ' Each fault table is indexed by row and then by damping column. For example,
                ' damping key 3 (30%) reads column 4 of the chosen table.
                Case 1 ' normal
                    F_M = a_N(NumPeriodo, tdamping)

                Case 2 ' reverse
                    F_M = a_R(NumPeriodo, tdamping)

                Case 3 ' strike slip
                    F_M = a_S(NumPeriodo, tdamping)

            End Select

            ' Soil type 0 uses the continuous Vs30 term with the sigma_TU column. The lettered
            ' classes use sigma_TM. A value outside 0–4 matches no case and leaves both G and
            ' Sigma at 0.
            Select Case paramSoilType
                ' Only this branch reads paramVs30. Every other soil class ignores whatever value
                ' was stored.
                Case 0 'No se ha especificado, en este caso sale Vs30

                    ' Vs30 must be positive here: Log10 of a zero or negative ratio gives negative
                    ' infinity or NaN. Example: Vs30 equal to V_a makes G = 0.
                    G = b_V(NumPeriodo, tdamping) * System.Math.Log10(paramVs30 / V_a(NumPeriodo, tdamping))
                    ' The Vs30 branch pairs with the sigma_TU column. The lettered classes read
                    ' sigma_TM, so the choice of soil type changes the dispersion as well as the
                    ' median.
                    Sigma = sigma_TU(NumPeriodo, tdamping)

                Case 1 ' Es roca
                    ' Class A adds no site term, so the other classes are offsets from it.
                    G = 0
                    ' Class A also keeps sigma_TM. Its median differs from B, C and D only through
                    ' G.
                    Sigma = sigma_TM(NumPeriodo, tdamping)

                ' For classes B, C and D, G is a fixed log10 offset for each row and damping
                ' column. For example, G = 0.1 multiplies the median by 10^0.1, about 1.26.
                Case 2 'suelo B
                    G = a_B(NumPeriodo, tdamping)
                    Sigma = sigma_TM(NumPeriodo, tdamping)

                Case 3 'suelo C
                    G = a_C(NumPeriodo, tdamping)
                    Sigma = sigma_TM(NumPeriodo, tdamping)

                ' D is the last accepted key. A soil value of 5 or more matches no Case here.
                Case 4 'suelo D
                    G = a_D(NumPeriodo, tdamping)
                    Sigma = sigma_TM(NumPeriodo, tdamping)

            End Select

            ' The variable is created as lognormal, and the type is not changed before it is
            ' returned.
            Dim Salida As New VariableAleatoria(TipoDistribucion.LogNormal)
            ' The local is named log, but the natural logarithm below is called as
            ' System.Math.Log, so the local does not clash with it.
            Dim log As Double

            ' The sum is in base 10. Magnitude enters linearly. Log10 needs a positive distance:
            ' an Rjb of 0 makes that term infinite, and the result follows it.
            log = a_1(NumPeriodo, tdamping) + a_2(NumPeriodo, tdamping) * M_w + F_M + G + a_3(NumPeriodo, tdamping) * System.Math.Log10(R_jb)

            ' Example with log = 2: row 21 (1.0 s) gives 100 × 39.48, about 3948, and row 1 gives
            ' 100 × 100 = 10000.
            If NumPeriodo > 1 Then
                ' Each row except the first is scaled by ω² = (2π/T)², with 6.283185308 as 2π. For
                ' row 21, T = 1.0 s, so the factor is about 39.48; at T = 0.5 s it is about 157.9.
                ' mvarPeriodo(0) stays 0, so rows start at 1.
                Salida.Central = (10 ^ log) * ((6.283185308 / mvarPeriodo(NumPeriodo)) ^ 2)
            Else
                ' Row 1 (T = 0.01 s) is not scaled by ω², which would be about 394784 there. It
                ' takes a fixed factor of 100 instead.
                Salida.Central = 10 ^ log * 100
            End If

            ' ln(10^Sigma) equals Sigma × ln 10. A Sigma of 0 gives a dispersion of 0.
            mu = System.Math.Log((10 ^ Sigma))
            ' Sigma is a base-10 standard deviation. Raising 10 to it and taking the natural log
            ' multiplies it by ln 10, giving a natural-log dispersion. Example: Sigma = 0.3 gives
            ' 0.3 × 2.3026 ≈ 0.691.
            Salida.Dispersion = System.Math.Log((10 ^ Sigma))

            ' Central is in cm/s/s and Dispersion is in natural-log units. getAcceleration
            ' interpolates between two of these results before converting units.
            Return Salida

        End Function

    End Class

End Namespace
