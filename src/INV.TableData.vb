Partial Module INV

    ''' <summary>
    ''' Maps one table field key to its display text for the current gear, bevelgear or hirth data.
    ''' Neither argument is ever assigned, so ByRef has no effect on the caller. Numbers go through
    ''' Math.Round(x, nodecimalplaces), which rounds half to even, so 0.125 at two places gives
    ''' "0.12", not "0.13". Math.Round throws ArgumentOutOfRangeException if nodecimalplaces is
    ''' below 0 or above 15. CStr and ToString format with the current culture, so the decimal
    ''' separator follows the user's locale. Trailing zeros are not padded, so 2.50 shows as "2.5".
    ''' </summary>
    Public Function GetTableData(ByRef value As String, ByRef typ As Integer) As String

        ' The matching Case assigns to the function name, and no Case ends with Exit Function, so
        ' that text is what the caller receives. Keys are matched by whole-string equality, so a
        ' key with a stray leading or trailing space matches no Case and falls through to Case
        ' Else.
        Select Case value

            Case "gear_d_Fa"
                ' Rounding and then taking the absolute value drops the sign of diameters and
                ' measurement sizes, so -45.678 at two places shows "45.68". Half-to-even rounding
                ' is symmetric, so swapping Round and Abs would give the same text.
                GetTableData = CStr(Math.Abs(Math.Round(gear.d_Fa, nodecimalplaces)))
            Case "gear_d_Na"
                ' This follows the same Abs-after-Round pattern as gear_d_Fa. For example, d_Na of
                ' -12.345 at one place rounds to -12.3, and Abs then gives "12.3".
                GetTableData = CStr(Math.Abs(Math.Round(gear.d_Na, nodecimalplaces)))
            Case "gear_d_Ff"
                GetTableData = CStr(Math.Abs(Math.Round(gear.d_Ff, nodecimalplaces)))
            Case "gear_d_Ffmax"
                GetTableData = CStr(Math.Abs(Math.Round(gear.d_Ffmax, nodecimalplaces)))
            Case "gear_d_amin"
                GetTableData = CStr(Math.Abs(Math.Round(gear.d_amin, nodecimalplaces)))
            Case "gear_d_amax"
                GetTableData = CStr(Math.Abs(Math.Round(gear.d_amax, nodecimalplaces)))
            Case "gear_alpha_nk"
                ' The angles and tooth-thickness allowances from here on keep their sign.
                GetTableData = CStr(Math.Round(gear.alpha_nk, nodecimalplaces))
            ' h_ko keeps its sign, so -0.4 at one place shows "-0.4" rather than "0.4".
            Case "gear_h_ko"
                GetTableData = CStr(Math.Round(gear.h_ko, nodecimalplaces))
            Case "gear_F_i_ss"
                GetTableData = CStr(Math.Round(gear.F_i_ss, nodecimalplaces))
            ' This key differs from "gear_F_i_ss" only in letter case. The two stay separate only
            ' while string comparison is binary, which is the Option Compare default. Under Option
            ' Compare Text this Case would never be reached.
            Case "gear_f_i_ss"
                ' The lower-case key reads kleinF_i_ss, a field separate from F_i_ss. The two
                ' cells can therefore show different numbers even though their keys look alike.
                GetTableData = CStr(Math.Round(gear.kleinF_i_ss, nodecimalplaces))
            Case "gear_pName"
                ' Text fields such as pName are returned as stored, with no rounding and no
                ' language lookup. If pName is Nothing, Nothing is returned, because only
                ' gear_material and gear_treatment_type below swap Nothing for "---".
                GetTableData = gear.pName
            Case "gear_d_Bezug"
                GetTableData = CStr(Math.Abs(Math.Round(gear.d_Bezug, nodecimalplaces)))
            Case "gear_material_type"
                GetTableData = gear.material_type
            Case "gear_A_sne_mG"
                ' Every "_mG" key in this run is a fixed placeholder. Its cell always reads "---"
                ' whatever the gear data holds.
                GetTableData = "---"
            Case "gear_A_sni_mG"
                GetTableData = "---"
            Case "gear_WK_min_mG"
                GetTableData = "---"
            Case "gear_WK_max_mG"
                GetTableData = "---"
            Case "gear_MdR_min_mG"
                GetTableData = "---"
            Case "gear_MdR_max_mG"
                GetTableData = "---"
            Case "gear_Mdk_min_mG"
                GetTableData = "---"
            Case "gear_Mdk_max_mG"
                GetTableData = "---"
            Case "gear_messungsart"
                ' messungsart is passed through unchanged, so the cell shows the stored text and
                ' not a translated label.
                GetTableData = gear.messungsart
            Case "gear_f_p_einzel"
                ' For "Zahnwelle" the value is printed only when toleranznormID is 0, and any
                ' other tolerance standard shows "---". Other gear types always print it. Equals
                ' is ordinal and case-sensitive, and it throws if gear.type is Nothing.
                If gear.type.Equals("Zahnwelle") Then
                    If gear.toleranznormID = ClGear.DIN5480_ID Then
                        GetTableData = CStr(Math.Round(gear.f_p_einzel, nodecimalplaces))
                    Else
                        GetTableData = "---"
                    End If
                Else
                    ' This branch is also taken for a gear.type that differs from "Zahnwelle" only
                    ' in letter case or spacing, because Equals is exact. For example, "zahnwelle"
                    ' prints f_p_einzel regardless of the tolerance standard.
                    GetTableData = CStr(Math.Round(gear.f_p_einzel, nodecimalplaces))
                End If
            Case "gear_F_p_gesamt"
                ' F_p_gesamt has no gear-type test, so it prints for every type. The single-pitch
                ' and runout cells on either side of it do have that test.
                GetTableData = CStr(Math.Round(gear.F_p_gesamt, nodecimalplaces))
            Case "gear_F_r"
                ' Same rule as gear_f_p_einzel: for "Zahnwelle", F_r is printed only under
                ' toleranznormID 0.
                If gear.type.Equals("Zahnwelle") Then
                    If gear.toleranznormID = ClGear.DIN5480_ID Then
                        GetTableData = CStr(Math.Round(gear.F_r, nodecimalplaces))
                    Else
                        GetTableData = "---"
                    End If
                Else
                    GetTableData = CStr(Math.Round(gear.F_r, nodecimalplaces))
                End If
            Case "gear_F_alpha"
                ' F_alpha, F_f and f_H_beta keep their sign and print without any condition, so a
                ' zero value shows "0".
                GetTableData = CStr(Math.Round(gear.F_alpha, nodecimalplaces))
            Case "gear_F_f"
                GetTableData = CStr(Math.Round(gear.F_f, nodecimalplaces))
            Case "gear_f_H_beta"
                GetTableData = CStr(Math.Round(gear.f_H_beta, nodecimalplaces))
            Case "gear_z"
                ' The tooth count is shown without sign and without rounding.
                GetTableData = CStr(Math.Abs(gear.z))
            Case "gear_b"
                ' Face width b is not passed through Abs, so a negative stored value prints with
                ' its minus sign.
                GetTableData = CStr(Math.Round(gear.b, nodecimalplaces))
            Case "gear_mn"
                ' The key "gear_mn" reads gear.m.
                GetTableData = CStr(Math.Round(gear.m, nodecimalplaces))
            Case "gear_beta"
                ' This cell rounds beta, but the direction cell below tests the raw value. So beta
                ' of 0.004 at two places shows "0" here while gear_direction still names a hand.
                GetTableData = CStr(Math.Round(gear.beta, nodecimalplaces))
            Case "gear_direction"
                ' A helix angle of exactly zero means there is no hand to report, so "---" is
                ' shown. The exact comparison means a tiny non-zero beta still prints a direction.
                If gear.beta = 0 Then
                    GetTableData = "---"
                Else
                    ' The meaning of schraegungsrichtung is inverted for typ 4. False means left
                    ' here, while True means left for every other typ. Keep both branches in step
                    ' when touching either one.
                    If typ = GEARRACK Then 'Zahnstange
                        ' This is the only place the typ argument is read. Every other key gives
                        ' the same text whatever typ is passed.
                        If gear.schraegungsrichtung = False Then
                            ' Direction words come from the language table, so the cell follows
                            ' the UI language.
                            GetTableData = lang.GetText("gear_direction_left")
                        Else
                            GetTableData = lang.GetText("gear_direction_right")
                        End If
                    Else
                        ' The explicit "= True" comparison makes True mean left for every typ
                        ' other than the rack. False falls to the right-hand branch.
                        If gear.schraegungsrichtung = True Then
                            GetTableData = lang.GetText("gear_direction_left")
                        Else
                            GetTableData = lang.GetText("gear_direction_right")
                        End If
                    End If
                End If
            Case "gear_alpha_n"
                GetTableData = CStr(Math.Round(gear.alpha_n, nodecimalplaces))
            Case "gear_p_name"
                ' This key is not "gear_pName" above: that one reads pName, and this one reads
                ' p_name. Both pass their text through unchanged.
                GetTableData = gear.p_name
            Case "gear_h_fp"
                GetTableData = CStr(Math.Round(gear.h_fp, nodecimalplaces))
            Case "gear_rho_ao"
                GetTableData = CStr(Math.Round(gear.rho_ao, nodecimalplaces))
            Case "gear_h_ap"
                GetTableData = CStr(Math.Round(gear.h_ap, nodecimalplaces))
            Case "gear_p_rpo"
                ' Like the other reference-profile values, p_rpo keeps its sign and is rounded to
                ' nodecimalplaces.
                GetTableData = CStr(Math.Round(gear.p_rpo, nodecimalplaces))
            Case "gear_alpha_p"
                GetTableData = CStr(Math.Round(gear.alpha_p, nodecimalplaces))
            Case "gear_tol_standard"
                ' toleranceStandard is passed through the language lookup, so it holds a text key
                ' rather than display text.
                GetTableData = lang.GetText(gear.toleranceStandard)
            Case "gear_quality"
                ' quality is returned without rounding or lookup, unlike tol_standard just above,
                ' which is translated.
                GetTableData = gear.quality
            Case "gear_x"
                ' Profile shift x keeps its sign, and ties round to even. For example, -0.25 at
                ' one place gives "-0.2".
                GetTableData = CStr(Math.Round(gear.x, nodecimalplaces))
            Case "gear_d"
                ' Each d_ key in this run drops the sign through Abs after rounding. For example,
                ' d of -80.125 at two places gives "80.12" under half-to-even rounding.
                GetTableData = CStr(Math.Abs(Math.Round(gear.d, nodecimalplaces)))
            Case "gear_d_a"
                GetTableData = CStr(Math.Abs(Math.Round(gear.d_a, nodecimalplaces)))
            Case "gear_d_f"
                GetTableData = CStr(Math.Abs(Math.Round(gear.d_f, nodecimalplaces)))
            Case "gear_d_fmin"
                GetTableData = CStr(Math.Abs(Math.Round(gear.d_fmin, nodecimalplaces)))
            Case "gear_d_fmax"
                GetTableData = CStr(Math.Abs(Math.Round(gear.d_fmax, nodecimalplaces)))
            Case "gear_h"
                ' Zero means "not set" and gives an empty cell, not "0" or "---". A value that is
                ' non-zero but rounds away still prints "0".
                If gear.zahnhoehe_h <> 0.0 Then
                    GetTableData = CStr(Math.Round(gear.zahnhoehe_h, nodecimalplaces))
                Else
                    GetTableData = ""
                End If
            Case "gear_modification_tip_dia"
                ' kopfhoehenaenderung prints with its sign and has no zero check, so zero shows
                ' "0".
                GetTableData = CStr(Math.Round(gear.kopfhoehenaenderung, nodecimalplaces))
            Case "gear_zd_name"
                ' zd_name is passed through unchanged, including Nothing.
                GetTableData = gear.zd_name
            Case "gear_A_sne"
                GetTableData = CStr(Math.Round(gear.A_sne, nodecimalplaces))
            Case "gear_A_sni"
                GetTableData = CStr(Math.Round(gear.A_sni, nodecimalplaces))
            Case "gear_k"
                ' k is shown without sign after rounding, like the diameters.
                GetTableData = CStr(Math.Abs(Math.Round(gear.k, nodecimalplaces)))
            Case "gear_WK"
                ' The WK keys each read their own field, and the nominal, max, min and "_mB"
                ' variants are not derived from one another here. All of them drop the sign.
                GetTableData = CStr(Math.Abs(Math.Round(gear.WK, nodecimalplaces)))
            Case "gear_WK_max"
                GetTableData = CStr(Math.Abs(Math.Round(gear.WK_max, nodecimalplaces)))
            Case "gear_WK_min"
                GetTableData = CStr(Math.Abs(Math.Round(gear.WK_min, nodecimalplaces)))
            Case "gear_WK_mB"
                GetTableData = CStr(Math.Abs(Math.Round(gear.WK_mB, nodecimalplaces)))
            Case "gear_WK_max_mB"
                GetTableData = CStr(Math.Abs(Math.Round(gear.WK_max_mB, nodecimalplaces)))
            Case "gear_WK_min_mB"
                GetTableData = CStr(Math.Abs(Math.Round(gear.WK_min_mB, nodecimalplaces)))
            Case "gear_dm"
                ' Unlike d and d_a, neither dm nor dm1 goes through Abs, so a negative value keeps
                ' its minus sign.
                GetTableData = CStr(Math.Round(gear.dm, nodecimalplaces))
            Case "gear_dm1"
                GetTableData = CStr(Math.Round(gear.dm1, nodecimalplaces))
            Case "gear_MdR"
                ' The MdR keys and the Mdk keys further down all use Abs after Round. They differ
                ' only in which stored field each one reads.
                GetTableData = CStr(Math.Abs(Math.Round(gear.MdR, nodecimalplaces)))
            Case "gear_MdR_max"
                GetTableData = CStr(Math.Abs(Math.Round(gear.MdR_max, nodecimalplaces)))
            Case "gear_MdR_min"
                GetTableData = CStr(Math.Abs(Math.Round(gear.MdR_min, nodecimalplaces)))
            Case "gear_MdR_mB"
                GetTableData = CStr(Math.Abs(Math.Round(gear.MdR_mB, nodecimalplaces)))
            Case "gear_MdR_max_mB"
                GetTableData = CStr(Math.Abs(Math.Round(gear.MdR_max_mB, nodecimalplaces)))
            Case "gear_MdR_min_mB"
                GetTableData = CStr(Math.Abs(Math.Round(gear.MdR_min_mB, nodecimalplaces)))
            Case "gear_Mdk"
                GetTableData = CStr(Math.Abs(Math.Round(gear.Mdk, nodecimalplaces)))
            Case "gear_Mdk_max"
                GetTableData = CStr(Math.Abs(Math.Round(gear.Mdk_max, nodecimalplaces)))
            Case "gear_Mdk_min"
                GetTableData = CStr(Math.Abs(Math.Round(gear.Mdk_min, nodecimalplaces)))
            Case "gear_Mdk_mB"
                GetTableData = CStr(Math.Abs(Math.Round(gear.Mdk_mB, nodecimalplaces)))
            Case "gear_Mdk_max_mB"
                GetTableData = CStr(Math.Abs(Math.Round(gear.Mdk_max_mB, nodecimalplaces)))
            Case "gear_Mdk_min_mB"
                GetTableData = CStr(Math.Abs(Math.Round(gear.Mdk_min_mB, nodecimalplaces)))
            Case "gear_s_vq_nom"
                ' The s_vq values and h_vq keep their sign. The sn_q keys further down behave the
                ' same way.
                GetTableData = CStr(Math.Round(gear.s_vq_nom, nodecimalplaces))
            Case "gear_s_vq_max"
                GetTableData = CStr(Math.Round(gear.s_vq_max, nodecimalplaces))
            Case "gear_s_vq_min"
                GetTableData = CStr(Math.Round(gear.s_vq_min, nodecimalplaces))
            Case "gear_h_vq"
                GetTableData = CStr(Math.Round(gear.h_vq, nodecimalplaces))
            Case "gear_d_Nf"
                ' d_Nf is shown without sign, but the LNf keys below keep theirs.
                GetTableData = CStr(Math.Abs(Math.Round(gear.d_Nf, nodecimalplaces)))
            Case "gear_LNf"
                ' An exact zero shows "---", but a small non-zero LNf that rounds to nothing
                ' prints "0". The pinion variant below follows the same rule.
                If gear.LNf = 0.0 Then
                    GetTableData = "---"
                Else
                    GetTableData = CStr(Math.Round(gear.LNf, nodecimalplaces))
                End If
            Case "gear_LNf_pinion"
                If gear.LNf_pinion = 0.0 Then
                    GetTableData = "---"
                Else
                    GetTableData = CStr(Math.Round(gear.LNf_pinion, nodecimalplaces))
                End If
            Case "gear_LFf"
                ' LFf has no zero check, unlike LNf just above, so an exact zero prints "0" rather
                ' than "---".
                GetTableData = CStr(Math.Round(gear.LFf, nodecimalplaces))
            Case "gear_diagramlength"
                ' The key is spelled "diagramlength", while the field read is diagrammlaenge.
                ' Callers must use the key spelling.
                GetTableData = CStr(Math.Abs(Math.Round(gear.diagrammlaenge, nodecimalplaces)))
            Case "gear_a"
                ' gear_a prints "0" when the distance is zero, whereas gear_a2 below leaves the
                ' cell empty in that case.
                GetTableData = CStr(Math.Abs(Math.Round(gear.a, nodecimalplaces)))
            Case "gear_a2"
                ' The "2"/"3" variants leave the cell empty when exactly zero. Non-zero distances
                ' are shown without sign, like their first counterparts.
                If gear.a2 = 0.0 Then
                    GetTableData = ""
                Else
                    GetTableData = CStr(Math.Abs(Math.Round(gear.a2, nodecimalplaces)))
                End If
            Case "gear_aAe"
                ' Unlike the distances, the allowances A_ae and A_ai and their "2" variants keep
                ' their sign because no Abs is applied.
                GetTableData = CStr(Math.Round(gear.A_ae, nodecimalplaces))
            Case "gear_aAi"
                GetTableData = CStr(Math.Round(gear.A_ai, nodecimalplaces))
            Case "gear_aAe2"
                If gear.A_ae2 = 0.0 Then
                    GetTableData = ""
                Else
                    GetTableData = CStr(Math.Round(gear.A_ae2, nodecimalplaces))
                End If
            Case "gear_aAi2"
                If gear.A_ai2 = 0.0 Then
                    GetTableData = ""
                Else
                    GetTableData = CStr(Math.Round(gear.A_ai2, nodecimalplaces))
                End If
            Case "gear_z2"
                ' A mating tooth count of zero leaves the cell empty rather than showing "0".
                If gear.z_GegenRad = 0.0 Then
                    GetTableData = ""
                Else
                    ' The mating tooth count is shown without sign and without rounding. For
                    ' example, -31 prints "31", and 0 never reaches this line.
                    GetTableData = CStr(Math.Abs(gear.z_GegenRad))
                End If
            Case "gear_z3"
                ' The second mating gear follows the same rule: an exact zero gives an empty cell,
                ' and any other value prints without sign.
                If gear.z_GegenRad2 = 0.0 Then
                    GetTableData = ""
                Else
                    GetTableData = CStr(Math.Abs(gear.z_GegenRad2))
                End If
            Case "gear_material"
                ' Only Nothing is replaced by "---". An empty string passes through and leaves the
                ' cell blank.
                If gear.material_name Is Nothing Then
                    GetTableData = "---"
                Else
                    GetTableData = gear.material_name
                End If
            Case "gear_treatment_type"
                ' DINTreatmentType uses the same rule as material_name. Nothing becomes "---", and
                ' an empty string passes through as a blank cell.
                If gear.DINTreatmentType Is Nothing Then
                    GetTableData = "---"
                Else
                    GetTableData = gear.DINTreatmentType
                End If
            Case "gear_hardness"
                ' The check looks only at the unit. A set unit with an unset Hardness prints "0"
                ' plus the unit. Example: Hardness 58.25 at one place gives "58.2" followed by a
                ' space and the unit text, because the tie rounds to even.
                If gear.Hardness_Unit Is Nothing Then
                    GetTableData = "---"
                Else
                    GetTableData = CStr(Math.Round(gear.Hardness, nodecimalplaces)) & " " & gear.Hardness_Unit
                End If
            Case "gear_hardening_depth"
                ' The hasEHT flag, not the value of EHT_H, decides whether a depth is shown. A
                ' true flag with EHT_H of 0 prints "0".
                If gear.hasEHT Then
                    GetTableData = CStr(Math.Round(gear.EHT_H, nodecimalplaces))
                Else
                    GetTableData = "---"
                End If
            Case "gear_m_t"
                ' Transverse module m_t keeps its sign, while d_b and d_w just below drop theirs
                ' through Abs.
                GetTableData = CStr(Math.Round(gear.m_t, nodecimalplaces))
            Case "gear_d_b"
                GetTableData = CStr(Math.Abs(Math.Round(gear.d_b, nodecimalplaces)))
            Case "gear_d_w"
                GetTableData = CStr(Math.Abs(Math.Round(gear.d_w, nodecimalplaces)))
            Case "gear_c"
                GetTableData = CStr(Math.Round(gear.c, nodecimalplaces))
            Case "gear_rho_F"
                GetTableData = CStr(Math.Round(gear.rho_F, nodecimalplaces))
            Case "gear_F_beta"
                GetTableData = CStr(Math.Round(gear.F_beta, nodecimalplaces))
            Case "gear_j_ti"
                ' j_ti and j_te print even when zero, showing "0". Their "2" variants below leave
                ' the cell empty on an exact zero.
                GetTableData = CStr(Math.Round(gear.j_ti, nodecimalplaces))
            Case "gear_j_te"
                GetTableData = CStr(Math.Round(gear.j_te, nodecimalplaces))
            Case "gear_j_ti2"
                If gear.j_ti2 = 0.0 Then
                    GetTableData = ""
                Else
                    GetTableData = CStr(Math.Round(gear.j_ti2, nodecimalplaces))
                End If
            Case "gear_j_te2"
                If gear.j_te2 = 0.0 Then
                    GetTableData = ""
                Else
                    GetTableData = CStr(Math.Round(gear.j_te2, nodecimalplaces))
                End If
            Case "gear_Kopfkantenbruch"
                ' These finishing values keep their sign and print "0" when zero, because there is
                ' no placeholder check.
                GetTableData = CStr(Math.Round(gear.Kopfkantenbruch, nodecimalplaces))
            Case "gear_fase"
                GetTableData = CStr(Math.Round(gear.fase, nodecimalplaces))
            Case "gear_rauhtiefeFlanke"
                GetTableData = CStr(Math.Round(gear.rauhtiefeFlanke, nodecimalplaces))
            Case "gear_rauhtiefeFuss"
                GetTableData = CStr(Math.Round(gear.rauhtiefeFuss, nodecimalplaces))
            Case "gear_werkzeugKommentar"
                ' werkzeugKommentar is passed through unchanged, so Nothing comes back as Nothing
                ' rather than "---".
                GetTableData = gear.werkzeugKommentar
            Case "gear_sn_q_nom"
                ' The sn_q values and h_aq, j_ne and j_ni keep their sign. Only the j_ne2 and
                ' j_ni2 variants below blank out an exact zero.
                GetTableData = CStr(Math.Round(gear.sn_q_nom, nodecimalplaces))
            Case "gear_sn_q_max"
                GetTableData = CStr(Math.Round(gear.sn_q_max, nodecimalplaces))
            Case "gear_sn_q_min"
                GetTableData = CStr(Math.Round(gear.sn_q_min, nodecimalplaces))
            Case "gear_h_aq"
                GetTableData = CStr(Math.Round(gear.h_aq, nodecimalplaces))
            Case "gear_j_ne"
                GetTableData = CStr(Math.Round(gear.j_ne, nodecimalplaces))
            Case "gear_j_ni"
                GetTableData = CStr(Math.Round(gear.j_ni, nodecimalplaces))
            Case "gear_j_ne2"
                If gear.j_ne2 = 0.0 Then
                    GetTableData = ""
                Else
                    GetTableData = CStr(Math.Round(gear.j_ne2, nodecimalplaces))
                End If
            Case "gear_j_ni2"
                If gear.j_ni2 = 0.0 Then
                    GetTableData = ""
                Else
                    GetTableData = CStr(Math.Round(gear.j_ni2, nodecimalplaces))
                End If
            Case "gear_radialesEinkugelMass_nom"
                ' Every radialesEinkugelMass and tangentialesZweiRollenmassIMO key drops the sign
                ' after rounding. Each "_mB" key reads its own field and is not computed from its
                ' nominal counterpart.
                GetTableData = CStr(Math.Abs(Math.Round(gear.radialesEinkugelMass_nom, nodecimalplaces)))
            Case "gear_radialesEinkugelMass_min"
                GetTableData = CStr(Math.Abs(Math.Round(gear.radialesEinkugelMass_min, nodecimalplaces)))
            Case "gear_radialesEinkugelMass_max"
                GetTableData = CStr(Math.Abs(Math.Round(gear.radialesEinkugelMass_max, nodecimalplaces)))
            Case "gear_radialesEinkugelMass_nom_mB"
                GetTableData = CStr(Math.Abs(Math.Round(gear.radialesEinkugelMass_nom_mB, nodecimalplaces)))
            Case "gear_radialesEinkugelMass_min_mB"
                GetTableData = CStr(Math.Abs(Math.Round(gear.radialesEinkugelMass_min_mB, nodecimalplaces)))
            Case "gear_radialesEinkugelMass_max_mB"
                GetTableData = CStr(Math.Abs(Math.Round(gear.radialesEinkugelMass_max_mB, nodecimalplaces)))
            Case "gear_tangentialesZweiRollenmassIMO_nom"
                GetTableData = CStr(Math.Abs(Math.Round(gear.tangentialesZweiRollenmassIMO_nom, nodecimalplaces)))
            Case "gear_tangentialesZweiRollenmassIMO_min"
                GetTableData = CStr(Math.Abs(Math.Round(gear.tangentialesZweiRollenmassIMO_min, nodecimalplaces)))
            Case "gear_tangentialesZweiRollenmassIMO_max"
                GetTableData = CStr(Math.Abs(Math.Round(gear.tangentialesZweiRollenmassIMO_max, nodecimalplaces)))
            Case "gear_tangentialesZweiRollenmassIMO_nom_mB"
                GetTableData = CStr(Math.Abs(Math.Round(gear.tangentialesZweiRollenmassIMO_nom_mB, nodecimalplaces)))
            Case "gear_tangentialesZweiRollenmassIMO_min_mB"
                GetTableData = CStr(Math.Abs(Math.Round(gear.tangentialesZweiRollenmassIMO_min_mB, nodecimalplaces)))
            Case "gear_tangentialesZweiRollenmassIMO_max_mB"
                GetTableData = CStr(Math.Abs(Math.Round(gear.tangentialesZweiRollenmassIMO_max_mB, nodecimalplaces)))
            Case "gear_zustellmassIMO_min"
                ' The zustellmassIMO values are not passed through Abs, unlike the measurement
                ' sizes just above, so a negative value keeps its minus sign.
                GetTableData = CStr(Math.Round(gear.zustellmassIMO_min, nodecimalplaces))
            Case "gear_zustellmassIMO_max"
                GetTableData = CStr(Math.Round(gear.zustellmassIMO_max, nodecimalplaces))
            Case "gear_zustellmassIMO_min_mB"
                GetTableData = CStr(Math.Round(gear.zustellmassIMO_min_mB, nodecimalplaces))
            Case "gear_zustellmassIMO_max_mB"
                GetTableData = CStr(Math.Round(gear.zustellmassIMO_max_mB, nodecimalplaces))

            Case "gear_kopfhoehenAenderungsfaktor"
                ' kopfhoehenAenderungsfaktor is a different field from kopfhoehenaenderung, which
                ' is read by gear_modification_tip_dia. Both keep their sign.
                GetTableData = CStr(Math.Round(gear.kopfhoehenAenderungsfaktor, nodecimalplaces))
            Case "gear_d_v"
                GetTableData = CStr(Math.Abs(Math.Round(gear.d_v, nodecimalplaces)))
            Case "gear_kopfradius"
                ' kopfradius keeps its sign and prints "0" when zero.
                GetTableData = CStr(Math.Round(gear.kopfradius, nodecimalplaces))
            Case "gear_comment_gear1"
                ' The length checks only cover arrays shorter than four. gear.comments itself must
                ' not be Nothing, because reading Length on Nothing throws. A missing entry gives
                ' an empty cell.
                If gear.comments.Length > 0 Then
                    GetTableData = gear.comments(0)
                Else
                    GetTableData = ""
                End If
            Case "gear_comment_gear2"
                ' Each comment key needs an array long enough for its own index. For example, with
                ' two entries, gear1 and gear2 get their text while gear3 and gear4 stay empty.
                If gear.comments.Length > 1 Then
                    GetTableData = gear.comments(1)
                Else
                    GetTableData = ""
                End If
            Case "gear_comment_gear3"
                If gear.comments.Length > 2 Then
                    GetTableData = gear.comments(2)
                Else
                    GetTableData = ""
                End If
            Case "gear_comment_gear4"
                If gear.comments.Length > 3 Then
                    GetTableData = gear.comments(3)
                Else
                    GetTableData = ""
                End If

            ' The rack values are printed with their sign, unlike the plain gear diameters above,
            ' which go through Abs.
            Case "gear_d_Ffmax_gearrack" 'Zahnstange
                ' This value is printed with its sign. For example, -3.456 at two places shows
                ' "-3.46".
                GetTableData = CStr(Math.Round(gear.d_Ffmax_Zahnstange, nodecimalplaces))
            Case "gear_d_Nf_gearrack" 'Zahnstange
                GetTableData = CStr(Math.Round(gear.d_Nf_Zahnstange, nodecimalplaces))
            Case "gear_a_gearrack" 'Zahnstange
                GetTableData = CStr(Math.Round(gear.a_GearRack, nodecimalplaces))
            Case "gear_d_gearrack" 'Zahnstange
                GetTableData = CStr(Math.Round(gear.d_Zahnstange, nodecimalplaces))
            Case "gear_d_a_gearrack" 'Zahnstange
                GetTableData = CStr(Math.Round(gear.d_a_Zahnstange, nodecimalplaces))
            Case "gear_d_f_gearrack" 'Zahnstange
                GetTableData = CStr(Math.Round(gear.d_f_Zahnstange, nodecimalplaces))
            Case "gear_d_b_gearrack" 'Zahnstange
                GetTableData = CStr(Math.Round(gear.d_b_Zahnstange, nodecimalplaces))
            Case "gear_d_w_gearrack" 'Zahnstange
                GetTableData = CStr(Math.Round(gear.d_w_Zahnstange, nodecimalplaces))
            Case "gear_LNf_gearrack" 'Zahnstange
                ' Unlike gear_LNf, the rack variant has no zero check, so an exact zero prints "0"
                ' instead of "---".
                GetTableData = CStr(Math.Round(gear.LNf_Zahnstange, nodecimalplaces))
            Case "gear_LFf_gearrack" 'Zahnstange
                GetTableData = CStr(Math.Round(gear.LFf_Zahnstange, nodecimalplaces))
            Case "gear_hz_gearrack" 'Zahnstange
                GetTableData = CStr(Math.Round(gear.hoeheZahnstange, nodecimalplaces))
            Case "gear_lz_gearrack" 'Zahnstange
                GetTableData = CStr(Math.Round(gear.laengeZahnstange, nodecimalplaces))

            Case "bevelgear_shaftAngle"
                ' From here on, bevelgear keys read only the bevelgear data and ignore gear and
                ' typ. Values shared by both parts, such as shaft angle, hypoid offset and the
                ' modules, are never bracketed.
                GetTableData = CStr(Math.Round(bevelgear.shaftAngle, nodecimalplaces))
            Case "bevelgear_hypoidOffset"
                GetTableData = CStr(Math.Round(bevelgear.hypoidOffset, nodecimalplaces))
            Case "bevelgear_meanNormalModule"
                GetTableData = CStr(Math.Round(bevelgear.meanNormalModule, nodecimalplaces))
            Case "bevelgear_outerTransverseModule"
                GetTableData = CStr(Math.Round(bevelgear.outerTransverseModule, nodecimalplaces))
            Case "bevelgear_teethCount_ritzel"
                ' Values for the part being drawn are printed plain, and the mating part's values
                ' go in brackets. A "_ritzel" key is bracketed when isRitzel is False, and a
                ' "_rad" key when it is True, so exactly one of each pair is bracketed. Example:
                ' isRitzel True and teethCount_rad 37 give "(37)".
                GetTableData = CStr(Math.Round(bevelgear.teethCount_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then
                    GetTableData = "(" & GetTableData & ")"
                End If
            Case "bevelgear_teethCount_rad"
                ' Here the bracket test is the reverse of the "_ritzel" key. With isRitzel False,
                ' a teethCount_rad of 37 prints as "37" while the pinion count gets the brackets.
                GetTableData = CStr(Math.Round(bevelgear.teethCount_rad, nodecimalplaces))
                If bevelgear.isRitzel Then
                    GetTableData = "(" & GetTableData & ")"
                End If

            Case "bevelgear_pitchDiameter_outer_ritzel"
                ' Brackets are added after rounding and formatting, so 123.456 at two places on
                ' the mating part shows "(123.46)".
                GetTableData = CStr(Math.Round(bevelgear.pitchDiameter_outer_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then
                    GetTableData = "(" & GetTableData & ")"
                End If
            Case "bevelgear_pitchDiameter_outer_rad"
                GetTableData = CStr(Math.Round(bevelgear.pitchDiameter_outer_rad, nodecimalplaces))
                If bevelgear.isRitzel Then
                    GetTableData = "(" & GetTableData & ")"
                End If
            Case "bevelgear_pitchDiameter_mean_ritzel"
                GetTableData = CStr(Math.Round(bevelgear.pitchDiameter_mean_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then
                    GetTableData = "(" & GetTableData & ")"
                End If
            Case "bevelgear_pitchDiameter_mean_rad"
                GetTableData = CStr(Math.Round(bevelgear.pitchDiameter_mean_rad, nodecimalplaces))
                If bevelgear.isRitzel Then
                    GetTableData = "(" & GetTableData & ")"
                End If

            Case "bevelgear_faceWidth"
                ' Face width and helix angle are values shared by both parts, so neither is
                ' bracketed.
                GetTableData = CStr(Math.Round(bevelgear.faceWidth, nodecimalplaces))
            Case "bevelgear_helixAngle"
                GetTableData = CStr(Math.Round(bevelgear.helixAngle, nodecimalplaces))

            Case "bevelgear_helixAngleDirection_ritzel"
                ' Both direction keys test the shared helixAngle, so a straight bevel pair shows
                ' "---" for both parts. The placeholder is never bracketed, even for the mating
                ' part.
                If bevelgear.helixAngle = 0.0 Then
                    GetTableData = "---"
                Else
                    ' In this single-line If form, True picks the "left" text and False picks
                    ' "right", the same sense as the non-rack gear direction.
                    If bevelgear.helixAngleDirection_ritzel Then : GetTableData = lang.GetText("gear_direction_left")
                    Else : GetTableData = lang.GetText("gear_direction_right") : End If
                    ' Brackets wrap the translated word, so the mating part shows "(" plus the
                    ' language text plus ")".
                    If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
                End If

            Case "bevelgear_helixAngleDirection_rad"
                If bevelgear.helixAngle = 0.0 Then
                    GetTableData = "---"
                Else
                    If bevelgear.helixAngleDirection_rad Then : GetTableData = lang.GetText("gear_direction_left")
                    Else : GetTableData = lang.GetText("gear_direction_right") : End If
                    ' For the "_rad" direction, the brackets appear when isRitzel is True, which
                    ' mirrors the "_ritzel" key.
                    If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
                End If

            Case "bevelgear_thicknessModificationCoefficient"
                ' Thickness modification, profile shift and pressure angle are shared values here,
                ' so they are printed without brackets and with their sign.
                GetTableData = CStr(Math.Round(bevelgear.thicknessModificationCoefficient, nodecimalplaces))
            Case "bevelgear_profileShift"
                GetTableData = CStr(Math.Round(bevelgear.profileShift, nodecimalplaces))
            Case "bevelgear_pressureAngle"
                GetTableData = CStr(Math.Round(bevelgear.pressureAngle, nodecimalplaces))
            Case "bevelgear_accuracy_grade"
                ' The accuracy grade is formatted like any measured value, so a non-integer grade
                ' is shown with decimals.
                GetTableData = CStr(Math.Round(bevelgear.accuracy_grade, nodecimalplaces))
            Case "bevelgear_backlash_j_et_minmax"
                ' Min and max are joined with " - ". A negative minimum therefore reads like
                ' "-0.05 - 0.1", and a reader must not mistake the separator for a sign.
                GetTableData = Math.Round(bevelgear.backlash_j_et_min, nodecimalplaces).ToString & " - " & Math.Round(bevelgear.backlash_j_et_max, nodecimalplaces).ToString
            Case "bevelgear_numberOfBladeGroups_ritzel"
                ' The number of blade groups is bracketed by the same isRitzel rule as the other
                ' "_ritzel"/"_rad" pairs.
                GetTableData = CStr(Math.Round(bevelgear.numberOfBladeGroups_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then
                    GetTableData = "(" & GetTableData & ")"
                End If
            Case "bevelgear_numberOfBladeGroups_rad"
                GetTableData = CStr(Math.Round(bevelgear.numberOfBladeGroups_rad, nodecimalplaces))
                If bevelgear.isRitzel Then
                    GetTableData = "(" & GetTableData & ")"
                End If

            Case "bevelgear_cutterRadius"
                ' cutterRadius is a single shared value, so no bracket is added. toothTraceName
                ' below is passed through as stored text.
                GetTableData = CStr(Math.Round(bevelgear.cutterRadius, nodecimalplaces))
            Case "bevelgear_toothTraceName"
                GetTableData = bevelgear.toothTraceName

            Case "bevelgear_kopfrundungsradius_rho_ao_ritzel"
                GetTableData = CStr(Math.Round(bevelgear.kopfrundungsradius_rho_ao_ritzel, nodecimalplaces))
                ' The colon-joined If is equivalent to the block form used above: the "_ritzel"
                ' value is bracketed when isRitzel is False.
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_kopfrundungsradius_rho_ao_rad"
                GetTableData = CStr(Math.Round(bevelgear.kopfrundungsradius_rho_ao_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_kopfhoehe_h_aP_ritzel"
                GetTableData = CStr(Math.Round(bevelgear.kopfhoehe_h_aP_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_kopfhoehe_h_aP_rad"
                GetTableData = CStr(Math.Round(bevelgear.kopfhoehe_h_aP_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_fusshoehe_h_fP_ritzel"
                GetTableData = CStr(Math.Round(bevelgear.fusshoehe_h_fP_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_fusshoehe_h_fP_rad"
                GetTableData = CStr(Math.Round(bevelgear.fusshoehe_h_fP_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_pitchAngle_ritzel"
                ' Each pitch, face and root angle pair follows the same rule. The drawn part's
                ' value is plain and the mating part's is bracketed, and neither drops its sign.
                GetTableData = CStr(Math.Round(bevelgear.pitchAngle_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_pitchAngle_rad"
                GetTableData = CStr(Math.Round(bevelgear.pitchAngle_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_faceAngle_ritzel"
                GetTableData = CStr(Math.Round(bevelgear.faceAngle_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_faceAngle_rad"
                GetTableData = CStr(Math.Round(bevelgear.faceAngle_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_rootAngle_ritzel"
                GetTableData = CStr(Math.Round(bevelgear.rootAngle_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_rootAngle_rad"
                GetTableData = CStr(Math.Round(bevelgear.rootAngle_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_accuracy_F_rT"
                ' accuracy_F_rT is a single value for the pair, so it is never bracketed.
                GetTableData = CStr(Math.Round(bevelgear.accuracy_F_rT, nodecimalplaces))

            Case "bevelgear_wholeDepth_mean_ritzel"
                ' The three wholeDepth pairs read separate fields for the mean, outer and inner
                ' positions, and each follows the isRitzel bracket rule.
                GetTableData = CStr(Math.Round(bevelgear.wholeDepth_mean_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_wholeDepth_mean_rad"
                GetTableData = CStr(Math.Round(bevelgear.wholeDepth_mean_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_wholeDepth_outer_ritzel"
                GetTableData = CStr(Math.Round(bevelgear.wholeDepth_outer_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_wholeDepth_outer_rad"
                GetTableData = CStr(Math.Round(bevelgear.wholeDepth_outer_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_wholeDepth_inner_ritzel"
                GetTableData = CStr(Math.Round(bevelgear.wholeDepth_inner_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_wholeDepth_inner_rad"
                GetTableData = CStr(Math.Round(bevelgear.wholeDepth_inner_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            ' Keys in this group are matched exactly as spelled here. Callers must pass "rizel",
            ' while the field read is addendum_mean_ritzel.
            Case "bevelgear_addendum_mean_rizel"
                GetTableData = CStr(Math.Round(bevelgear.addendum_mean_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_addendum_mean_rad"
                GetTableData = CStr(Math.Round(bevelgear.addendum_mean_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_addendum_outer_rizel"
                GetTableData = CStr(Math.Round(bevelgear.addendum_outer_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_addendum_outer_rad"
                GetTableData = CStr(Math.Round(bevelgear.addendum_outer_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_addendum_inner_rizel"
                GetTableData = CStr(Math.Round(bevelgear.addendum_inner_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_addendum_inner_rad"
                GetTableData = CStr(Math.Round(bevelgear.addendum_inner_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_dedendum_mean_rizel"
                GetTableData = CStr(Math.Round(bevelgear.dedendum_mean_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_dedendum_mean_rad"
                GetTableData = CStr(Math.Round(bevelgear.dedendum_mean_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_dedendum_outer_rizel"
                GetTableData = CStr(Math.Round(bevelgear.dedendum_outer_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_dedendum_outer_rad"
                GetTableData = CStr(Math.Round(bevelgear.dedendum_outer_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_dedendum_inner_rizel"
                GetTableData = CStr(Math.Round(bevelgear.dedendum_inner_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_dedendum_inner_rad"
                GetTableData = CStr(Math.Round(bevelgear.dedendum_inner_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_circularToothThickness_outer_ritzel"
                ' The circular tooth thickness, addendum-reduction and cone-distance pairs below
                ' all use the same isRitzel bracket rule.
                GetTableData = CStr(Math.Round(bevelgear.circularToothThickness_outer_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_circularToothThickness_outer_rad"
                GetTableData = CStr(Math.Round(bevelgear.circularToothThickness_outer_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_circularToothThickness_mean_ritzel"
                GetTableData = CStr(Math.Round(bevelgear.circularToothThickness_mean_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_circularToothThickness_mean_rad"
                GetTableData = CStr(Math.Round(bevelgear.circularToothThickness_mean_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_adendumReduction_s_vam_ritzel"
                GetTableData = CStr(Math.Round(bevelgear.adendumReduction_s_vam_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_adendumReduction_s_vam_rad"
                GetTableData = CStr(Math.Round(bevelgear.adendumReduction_s_vam_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_coneDistance_outer_ritzel"
                GetTableData = CStr(Math.Round(bevelgear.coneDistance_outer_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_coneDistance_outer_rad"
                GetTableData = CStr(Math.Round(bevelgear.coneDistance_outer_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_coneDistance_mean_ritzel"
                GetTableData = CStr(Math.Round(bevelgear.coneDistance_mean_ritzel, nodecimalplaces))
                If Not bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If
            Case "bevelgear_coneDistance_mean_rad"
                GetTableData = CStr(Math.Round(bevelgear.coneDistance_mean_rad, nodecimalplaces))
                If bevelgear.isRitzel Then : GetTableData = "(" & GetTableData & ")" : End If

            Case "bevelgear_comment_ritzel"
                ' Unlike the gear comments, there is no length check here. bevelgear.comments must
                ' hold at least two elements and must not be Nothing, or this line and the next
                ' throw.
                GetTableData = bevelgear.comments(0)
            Case "bevelgear_comment_rad"
                GetTableData = bevelgear.comments(1)

            Case "hirth_outerDiameter"
                ' From here on, hirth keys read only the hirth data. No Abs is applied, so every
                ' numeric value keeps its sign.
                GetTableData = CStr(Math.Round(hirth.outerDiameter, nodecimalplaces))
            Case "hirth_innerDiameter"
                ' The key says innerDiameter, while the field read is innenDiameter. Callers must
                ' pass the key spelling.
                GetTableData = CStr(Math.Round(hirth.innenDiameter, nodecimalplaces))
            Case "hirth_teethCount"
                ' The tooth count is printed without rounding.
                GetTableData = CStr(hirth.teethCount)
            Case "hirth_outertoothdepth"
                GetTableData = CStr(Math.Round(hirth.outertoothdepth, nodecimalplaces))
            Case "hirth_innertoothdepth"
                GetTableData = CStr(Math.Round(hirth.innertoothdepth, nodecimalplaces))
            Case "hirth_effectivetoothdepth"
                GetTableData = CStr(Math.Round(hirth.effectivetoothdepth, nodecimalplaces))
            Case "hirth_zahnspitzenspiel"
                ' The key is spelled with a lower-case "s", while the field is zahnspitzenSpiel.
                ' Matching uses only the key.
                GetTableData = CStr(Math.Round(hirth.zahnspitzenSpiel, nodecimalplaces))
            Case "hirth_zahnfussradius"
                GetTableData = CStr(Math.Round(hirth.zahnfussradius, nodecimalplaces))
            Case "hirth_fraesbahnwinkel_alpha"
                GetTableData = CStr(Math.Round(hirth.fraesbahnwinkel_alpha, nodecimalplaces))
            Case "hirth_flankenwinkel_beta"
                GetTableData = CStr(Math.Round(hirth.flankenwinkel_beta, nodecimalplaces))
            Case "hirth_flankenwinkel_gamma"
                GetTableData = CStr(Math.Round(hirth.flankenwinkel_gamma, nodecimalplaces))
            Case "hirth_teilungswinkel_phi_t"
                ' The key "hirth_teilungswinkel_phi_t" reads angularPitch and rounds it like the
                ' other angles.
                GetTableData = CStr(Math.Round(hirth.angularPitch, nodecimalplaces))
            Case "hirth_kommentar"
                ' The hirth comment is passed through unchanged, so Nothing comes back as Nothing.
                GetTableData = hirth.comment
            Case Else
                ' An unknown key comes back unchanged instead of raising an error. A misspelled
                ' key therefore shows up as its own name in the table cell, and adding a field
                ' means adding a Case here with the exact caller spelling.
                GetTableData = value

        End Select

    End Function

End Module
