' Loads one gear's data out of a calculation XmlDocument into public fields, and turns that gear's
' CAD point nodes into ordered profile point lists for plotting. The gear is chosen by the nr
' attribute of the parent element. SetData does all the reading. Plain values come from the
' Geometrie, Werkzeug, Pruefmasse, Toleranzen, material, tragfaehigkeit and GearPair elements. The
' CAD children are then gathered into a foot chain and a flank chain, each point stored once as
' read and once with x negated. SetData calls createFeetSpline before createFlankSpline, because
' the flank step reads the foot list through FUarray, and calls createKK only when Kopfkantenbruch
' is nonzero; every assignment to the five array properties appends one point.
#Region " Imports "

Imports System.Xml
Imports Microsoft.VisualBasic.Compatibility.VB6

#End Region

''' <summary>
''' Holds the values of one gear. SetData assigns a field only when it finds the matching element,
''' so a field whose element is absent keeps its earlier value. The counters in the array property
''' setters live as long as the instance, so the point lists only grow across calls.
''' </summary>
Friend Class ClGear
    ' Variables for getData
    Public z_GegenRad, z_GegenRad2 As Integer
    ''' <summary>
    ''' a is the a attribute of the GearPair element that SetData treats as this gear's own pair. a2
    ''' takes the other pair's a and is only assigned when type is not GearPair.
    ''' </summary>
    Public a, a2 As Double
    ''' <summary>
    ''' Taken from the Pruefmasse child of the same GearPair element that supplies a, together with
    ''' j_ti and j_te.
    ''' </summary>
    Public A_ae, A_ai As Double
    Public kopfhoehenaenderung As Double
    Public zahnhoehe_h As Double
    Public d_Fa As Double
    Public d_Na As Double
    Public d_Ff As Double
    ''' <summary>
    ''' d_Nf and d_Ff, together with d_b, feed LNf and LFf, which SetData derives right after the
    ''' Geometrie pass.
    ''' </summary>
    Public d_Nf As Double
    Public d_Ffmin As Double
    Public d_Ffmax As Double
    ''' <summary>
    ''' The _mB fields come from attributes with the suffix _mB on the W_k and Messkoerper children
    ''' of the gear's Pruefmasse element. dm1 receives the same D_M attribute as dm.
    ''' </summary>
    Public WK_mB, WK_min_mB, WK_max_mB, dm1, Mdk, Mdk_mB, Mdk_min_mB, Mdk_max_mB, MdR, MdR_min, MdR_max, MdR_mB, MdR_min_mB, MdR_max_mB As Double
    Public s_vq_nom, s_vq_min, s_vq_max As Double
    Public h_vq, diagrammlaenge As Double ' Zahnkopfhöhe verschiebung und Diagrammlänge bei Verzahnung 
    ''' <summary>
    ''' Derived in SetData as sqrt((diameter/2)^2 - (d_b/2)^2) for d_Nf and d_Ff respectively. Each
    ''' is set to 0 when its diameter is not larger in magnitude than d_b.
    ''' </summary>
    Public LNf, LFf As Double
    Public d_b As Double
    Public material_name As String
    ''' <summary>
    ''' Each of these is assigned only if its own attribute appears on the gear's material element.
    ''' An attribute left out keeps the old value.
    ''' </summary>
    Public Hardness As Double, Hardness_Unit As String, DINTreatmentType As String
    ''' <summary>
    ''' Read from the Eht_H attribute of the Flank child under CaseDepth in the gear's
    ''' tragfaehigkeit element.
    ''' </summary>
    Public EHT_H As Double ' Einsatzhärtetiefe
    Public schraegungsrichtung As Boolean
    Public nr As Short
    Public z As Short
    Public b As Double
    Public x As Double
    Public m As Double
    Public alpha_n As Double
    Public beta As Double
    Public Innendurchmesser As Double
    Public fase As Double
    Public Kopfkantenbruch As Double
    ''' <summary>
    ''' SetData resets this to False on each matching Geometrie node and sets it to True when
    ''' Kopfkantenbruch is nonzero. It gates the call to createKK.
    ''' </summary>
    Public KK As Boolean
    Public d As Double ' Teilkreisdurchmesser
    Public d_f As Double ' Fusskreisdurchmesser
    Public d_a As Double ' Kopfkreisdurchmesser
    Public p_x As Double ' Umfangsteilung
    Public p_name As String ' name des werkzeuges 
    Public h_ap As Double ' hAP oberer punkt der evolventenverzahnung
    Public h_fp As Double ' hFP unterer punkt der evolventenverzahnung
    Public rho_ao As Double ' rhoAO rundungsradius der Zahnköpfe
    Public alpha_nk As Double
    Public h_ko As Double
    Public alpha_p As Double
    Public p_rpo As Double
    Public s_pr As Double
    Public zd_name As String   ' Verzahnungsdatenname
    Public A_sne As Double
    Public A_sni As Double    ' Zahndickenabmasse
    Public sn_q_nom As Double, sn_q_min As Double, sn_q_max As Double ' Zahndickenabmasse sehne
    Public d_amin As Double, d_amax As Double ' kopfkreisdurchmesser max & min
    ''' <summary>
    ''' Read from the nom, min and max attributes of the W_k child of the gear's Pruefmasse element.
    ''' </summary>
    Public WK_min, WK, WK_max As Double ' WK_min Wk_max Wk in mm bei Zweipunktweg
    ''' <summary>
    ''' h_aq comes from the Zahnkopfhoehe child; k, dm and the three Mdk values come from the
    ''' Messkoerper child of the same Pruefmasse element.
    ''' </summary>
    Public h_aq, k, dm, Mdk_min, Mdk_max As Double
    ' Gearspezific
    Public quality As String
    ''' <summary>
    ''' Taken from the type attribute of the first Calculation element. The value GearPair selects
    ''' the two-gear paths in SetData. Any other value selects the three-gear paths, which look up
    ''' the Sun - Planet and Planet - Annulus pairs.
    ''' </summary>
    Public type As String
    Public m_t As Double ' m_t ebene Modul
    Public d_w As Double ' d_w Wälzkreisdurchmesser
    Public c As Double ' c  Mittelwert der Kopflücke
    Public j_ti As Double ' Verdrehflankenspiel innen
    Public j_te As Double ' Verdrehflankenspiel außen
    Public rho_F As Double ' rho_F Winkel erste berührung
    Public F_beta As Double
    Public rauhtiefeFlanke As Double
    Public rauhtiefeFuss As Double

    ' hidden fields for properties
    Private intFL1array() As ClGearPoint
    ''' <summary>
    ''' The int arrays are the backing stores of the array properties. Only the setters change them,
    ''' adding one point per assignment. Nothing in the class shrinks or clears them.
    ''' </summary>
    Private intFL2array() As ClGearPoint
    Private intFUarray() As ClGearPoint
    Private intKK1array() As ClGearPoint
    Private intKK2array() As ClGearPoint
    ''' <summary>
    ''' Working list for createFeetSpline: the deduplicated foot points in reverse order, followed
    ''' by their mirrored copies. It holds the same sequence that FUarray receives.
    ''' </summary>
    Private feetpoints() As ClGearPoint

    ' variables for Loops
    Public FL1length As Short
    ''' <summary>
    ''' FL1length, FL2length and FUlength hold the point counts of the matching lists, that is, the
    ''' last valid index plus one. Each setter copies its own Static counter into the field after
    ''' appending.
    ''' </summary>
    Public FL2length As Short
    Public FUlength As Short
    Public KPoint As New ClGearPoint

    '********************************************************************************************************************
    '* Out myClGear in xml document
    '*
    '********************************************************************************************************************
    Public XML_Data As XmlDocument
    Public A_da_userDefined As Double    ' user defined outer diameter of gear, if 0 than nothing has been defined

    ''' <summary>
    ''' Fills this object for the gear whose parent element has an nr equal to gearnr. The nr text
    ''' is compared numerically, so "0" matches 0. Later matching nodes overwrite earlier ones.
    ''' Returns True only when the gear's CAD node has a Hauptschneide child, and only then are the
    ''' foot, flank and tip-edge lists built.
    ''' </summary>
    Public Function SetData(ByRef objCalcXML As XmlDocument, ByRef gearnr As Short) As Boolean    ' outputs data from indataArray and EvolventenArray in structure myCLgear
        Dim myFoundCadData As Boolean
        Dim myFlankKoordinaten As XmlNodeList
        Dim myFeetKoordinaten As Object
        ' Counts every Hauptschneide node seen, whether or not it is taken into the flank chain.
        Dim NumFeetPointsArray As Short
        Dim myFeetSPoint As ClGearPoint
        Dim myFeetEPoint As ClGearPoint
        ' S arrays receive points as read and E arrays receive the same points with x negated. A
        ' pair of S and E entries always shares its index.
        Dim myFeetKoordinatenArrayS() As ClGearPoint = Nothing
        Dim myFeetKoordinatenArrayE() As ClGearPoint = Nothing
        Dim myFlankKoordinatenArrayS() As ClGearPoint = Nothing
        Dim myFlankKoordinatenArrayE() As ClGearPoint = Nothing
        Dim myKKKoordinaten As XmlNodeList
        Dim d_kkp As Double
        ' Hold only the Kopfkantenbruch points, which createKK later reads at indexes 0 and 1.
        Dim myKKpS() As ClGearPoint = Nothing
        Dim myKKpE() As ClGearPoint = Nothing
        Dim cntr, cntr2 As Short
        Dim KK1Nodes, FL1Nodes, KK2Nodes, FL2Nodes As Object
        Dim FUNodes As XmlNodeList
        Dim myrow As XmlNode
        Dim myNodeList, nodelist1 As XmlNodeList
        ' Scratch pair reused for every point read. What it holds after a loop is relied on later:
        ' the last point read, with x already negated. myFeetReference and d_kkp are built from
        ' that.
        Dim myPointArrayFeet(1) As Double
        Dim myFeetReference() As Double
        Dim myCadData As XmlNodeList
        ' Becomes True only when a Hauptschneide child is found. It is the return value and it
        ' gates building the point lists.
        Dim myPointFoundAtStart As Boolean
        Dim counters As Integer
        Dim myKKStartnodes, myKKEndnodes, myKKStart As Object
        Dim i, cntr3 As Integer

        ReDim myFeetReference(1)
        myPointFoundAtStart = False

        ' Retrieve nomal data
        myCadData = objCalcXML.GetElementsByTagName("Calculation")
        ' type must be read before the Geometrie loop, because that loop branches on it for every
        ' node that is not this gear's own.
        If (Not myCadData.Item(0) Is Nothing) Then
            Me.type = myCadData.Item(0).Attributes.GetNamedItem("type").Value
        End If
        myCadData = objCalcXML.GetElementsByTagName("Geometrie")
        If (Not myCadData.Item(0) Is Nothing) Then
            For cntr = 0 To myCadData.Count - 1
                ' Every Geometrie node is visited. The node whose parent nr equals gearnr fills
                ' this gear's own fields, and each of the other nodes runs the counterpart lookup
                ' below.
                If myCadData.Item(cntr).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr Then
                    Me.z = getAttrValuedbl(myCadData.Item(cntr), "z")
                    Me.b = getAttrValuedbl(myCadData.Item(cntr), "b")
                    Me.beta = getAttrValuedbl(myCadData.Item(cntr), "beta")
                    Me.d = getAttrValuedbl(myCadData.Item(cntr), "d")
                    Me.d_f = getAttrValuedbl(myCadData.Item(cntr), "d_f")
                    Me.d_a = getAttrValuedbl(myCadData.Item(cntr), "d_a")
                    Me.d_amin = getAttrValuedbl(myCadData.Item(cntr), "d_aMin")
                    Me.d_amax = getAttrValuedbl(myCadData.Item(cntr), "d_aMax")
                    Me.p_x = getAttrValuedbl(myCadData.Item(cntr), "p_x")
                    Me.x = getAttrValuedbl(myCadData.Item(cntr), "x")
                    Me.Kopfkantenbruch = getAttrValuedbl(myCadData.Item(cntr), "Kopfkantenbruch")

                    ' Resetting first means a zero Kopfkantenbruch clears a KK flag left over from
                    ' an earlier call.
                    KK = False
                    If Kopfkantenbruch <> 0 Then
                        KK = True
                    End If

                    Me.Innendurchmesser = getAttrValuedbl(myCadData.Item(cntr), "Innendurchmesser")
                    Me.m = getAttrValuedbl(myCadData.Item(cntr), "m")
                    Me.alpha_n = getAttrValuedbl(myCadData.Item(cntr), "alpha_n")
                    ' The attribute text is converted to Boolean by VB's implicit conversion, so
                    ' it has to be a Boolean word or a number.
                    Me.schraegungsrichtung = getAttrValue(myCadData.Item(cntr), "schraegungsrichtung")
                    Me.fase = getAttrValuedbl(myCadData.Item(cntr), "Fase")
                    Me.kopfhoehenaenderung = getAttrValuedbl(myCadData.Item(cntr), "kopfhoehenaenderung")
                    Me.d_Fa = getAttrValuedbl(myCadData.Item(cntr), "d_Fa")
                    Me.d_Na = getAttrValuedbl(myCadData.Item(cntr), "d_Na")
                    Me.d_Ff = getAttrValuedbl(myCadData.Item(cntr), "d_Ff")
                    Me.d_Ffmin = getAttrValuedbl(myCadData.Item(cntr), "d_Ffmin")
                    Me.d_Ffmax = getAttrValuedbl(myCadData.Item(cntr), "d_Ffmax")
                    Me.d_Nf = getAttrValuedbl(myCadData.Item(cntr), "d_Nf")
                    Me.d_b = getAttrValuedbl(myCadData.Item(cntr), "d_b")
                    Me.m_t = getAttrValuedbl(myCadData.Item(cntr), "m_t")
                    Me.d_w = getAttrValuedbl(myCadData.Item(cntr), "d_w")
                    Me.c = getAttrValuedbl(myCadData.Item(cntr), "c")
                    Me.A_da_userDefined = getAttrValuedbl(myCadData.Item(cntr), "A_da_userDefined")
                ElseIf type = "GearPair" Then
                    Me.z_GegenRad = getAttrValuedbl(myCadData.Item(cntr), "z")
                    Me.z_GegenRad2 = 0
                Else
                    ' Three-gear case: the inner loop rescans all Geometrie nodes and picks
                    ' counterparts by nr. Gear 0 takes nr 1 then nr 2. Gear 1 takes nr 0 then nr
                    ' 2. Gear 2, or any other gearnr, takes nr 1 as z_GegenRad and nr 0 as
                    ' z_GegenRad2. The rescan runs once per non-matching node and gives the same
                    ' result each time.
                    If gearnr = 0 Then
                        For i = 0 To myCadData.Count - 1
                            If myCadData.Item(i).ParentNode.Attributes.GetNamedItem("nr").Value = 1.0# Then
                                Me.z_GegenRad = getAttrValuedbl(myCadData.Item(i), "z")
                            ElseIf myCadData.Item(i).ParentNode.Attributes.GetNamedItem("nr").Value = 2.0# Then
                                Me.z_GegenRad2 = getAttrValuedbl(myCadData.Item(i), "z")
                            End If
                        Next i
                    ElseIf gearnr = 1 Then
                        For i = 0 To myCadData.Count - 1
                            If myCadData.Item(i).ParentNode.Attributes.GetNamedItem("nr").Value = 0.0# Then
                                Me.z_GegenRad = getAttrValuedbl(myCadData.Item(i), "z")
                            ElseIf myCadData.Item(i).ParentNode.Attributes.GetNamedItem("nr").Value = 2.0# Then
                                Me.z_GegenRad2 = getAttrValuedbl(myCadData.Item(i), "z")
                            End If
                        Next i

                    Else   ' gearnr=2
                        For i = 0 To myCadData.Count - 1
                            If myCadData.Item(i).ParentNode.Attributes.GetNamedItem("nr").Value = 0.0# Then
                                Me.z_GegenRad2 = getAttrValuedbl(myCadData.Item(i), "z")
                            ElseIf myCadData.Item(i).ParentNode.Attributes.GetNamedItem("nr").Value = 1.0# Then
                                Me.z_GegenRad = getAttrValuedbl(myCadData.Item(i), "z")
                            End If
                        Next i
                    End If
                End If
            Next cntr
        End If
        ' Computes sqrt((d_Nf/2)^2 - (d_b/2)^2). Example: d_Nf = 100 and d_b = 90 give sqrt(2500 -
        ' 2025) ≈ 21.79. When |d_Nf| is not above |d_b|, the else branch returns 0 and the square
        ' root is never taken with a negative argument.
        If Math.Abs(Me.d_Nf) > Math.Abs(Me.d_b) Then
            LNf = Math.Sqrt(Math.Pow(Me.d_Nf / 2.0#, 2.0#) - Math.Pow(Me.d_b / 2.0#, 2.0#))
        Else
            LNf = 0
        End If
        ' The same length for d_Ff.
        If Math.Abs(Me.d_Ff) > Math.Abs(Me.d_b) Then
            LFf = Math.Sqrt(Math.Pow(Me.d_Ff / 2.0#, 2.0#) - Math.Pow(Me.d_b / 2.0#, 2.0#))
        Else
            LFf = 0
        End If
        myCadData = objCalcXML.GetElementsByTagName("Werkzeug")
        If (Not myCadData.Item(0) Is Nothing) Then
            ' Tool values come from the Werkzeug node whose parent nr equals gearnr. If several
            ' match, the last one wins.
            For cntr = 0 To myCadData.Count - 1
                If myCadData.Item(cntr).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr Then
                    Me.p_name = getAttrValue(myCadData.Item(cntr), "name")
                    Me.h_ap = getAttrValuedbl(myCadData.Item(cntr), "h_aP")
                    Me.h_fp = getAttrValuedbl(myCadData.Item(cntr), "h_fP")
                    Me.rho_ao = getAttrValuedbl(myCadData.Item(cntr), "rho_ao")
                    Me.alpha_nk = getAttrValuedbl(myCadData.Item(cntr), "alpha_nk")
                    Me.h_ko = getAttrValuedbl(myCadData.Item(cntr), "h_ko")
                    Me.alpha_p = getAttrValuedbl(myCadData.Item(cntr), "alpha_p")
                    Me.p_rpo = getAttrValuedbl(myCadData.Item(cntr), "p_rpo")
                    Me.s_pr = getAttrValuedbl(myCadData.Item(cntr), "s_pr")
                End If
            Next cntr
        End If
        myCadData = objCalcXML.GetElementsByTagName("Pruefmasse")
        If (Not myCadData.Item(0) Is Nothing) Then
            For cntr = 0 To myCadData.Count - 1
                ' Only Pruefmasse nodes under a Gear element are read here. The Pruefmasse child
                ' of a GearPair element is read further down for A_ae, A_ai and the backlash
                ' values.
                If myCadData.Item(cntr).ParentNode.Name = "Gear" Then
                    If myCadData.Item(cntr).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr Then
                        ' zd_name joins the abmassreihe and toleranzreihe texts with no separator
                        ' between them.
                        Me.zd_name = getAttrValue(myCadData.Item(cntr), "abmassreihe") & getAttrValue(myCadData.Item(cntr), "toleranzreihe")
                        Me.A_sne = getAttrValuedbl(myCadData.Item(cntr), "a_sne")
                        Me.A_sni = getAttrValuedbl(myCadData.Item(cntr), "a_sni")
                        myNodeList = myCadData.Item(cntr).ChildNodes
                        Me.diagrammlaenge = getAttrValuedbl(myCadData.Item(cntr), "diagrammlaenge")
                        ' Children are told apart by name. Each known name sets its own group of
                        ' fields, and unknown children are ignored.
                        If (Not myNodeList.Item(0) Is Nothing) Then
                            For counters = 0 To myNodeList.Count - 1
                                If myNodeList.Item(counters).Name = "s_nq" Then
                                    Me.sn_q_nom = getAttrValuedbl(myNodeList.Item(counters), "nom")
                                    Me.sn_q_min = getAttrValuedbl(myNodeList.Item(counters), "min")
                                    Me.sn_q_max = getAttrValuedbl(myNodeList.Item(counters), "max")
                                End If
                                If myNodeList.Item(counters).Name = "s_vq" Then
                                    Me.s_vq_nom = getAttrValuedbl(myNodeList.Item(counters), "nom")
                                    Me.s_vq_min = getAttrValuedbl(myNodeList.Item(counters), "min")
                                    Me.s_vq_max = getAttrValuedbl(myNodeList.Item(counters), "max")
                                End If
                                If myNodeList.Item(counters).Name = "W_k" Then
                                    Me.WK = getAttrValuedbl(myNodeList.Item(counters), "nom")
                                    Me.WK_min = getAttrValuedbl(myNodeList.Item(counters), "min")
                                    Me.WK_max = getAttrValuedbl(myNodeList.Item(counters), "max")
                                    ' nom_mB, min_mB, max_mB abfragen
                                    Me.WK_mB = getAttrValuedbl(myNodeList.Item(counters), "nom_mB")
                                    Me.WK_min_mB = getAttrValuedbl(myNodeList.Item(counters), "min_mB")
                                    Me.WK_max_mB = getAttrValuedbl(myNodeList.Item(counters), "max_mB")

                                End If
                                If myNodeList.Item(counters).Name = "Zahnkopfhoehe" Then
                                    Me.h_aq = getAttrValuedbl(myNodeList.Item(counters), "h_aq")
                                    Me.h_vq = getAttrValuedbl(myNodeList.Item(counters), "h_vq")
                                    ' zahnhoehe_h is assigned only when the attribute exists, so
                                    ' without it the field keeps its earlier value. h_aq and h_vq,
                                    ' by contrast, are read every time.
                                    If CType(myNodeList.Item(counters), XmlElement).HasAttribute("zahnhoehe_h") Then
                                        Me.zahnhoehe_h = getAttrValuedbl(myNodeList.Item(counters), "zahnhoehe_h")
                                    End If
                                End If

                                If myNodeList.Item(counters).Name = "Messkoerper" Then
                                    Me.k = getAttrValuedbl(myNodeList.Item(counters), "k")
                                    ' dm and dm1 both receive D_M.
                                    Me.dm = getAttrValuedbl(myNodeList.Item(counters), "D_M")
                                    Me.dm1 = getAttrValuedbl(myNodeList.Item(counters), "D_M")
                                    Me.Mdk = getAttrValuedbl(myNodeList.Item(counters), "M_dK")
                                    Me.Mdk_min = getAttrValuedbl(myNodeList.Item(counters), "M_dK_min")
                                    Me.Mdk_max = getAttrValuedbl(myNodeList.Item(counters), "M_dK_max")
                                    ' mB abfragen
                                    Me.Mdk_mB = getAttrValuedbl(myNodeList.Item(counters), "M_dK_mB")
                                    Me.Mdk_min_mB = getAttrValuedbl(myNodeList.Item(counters), "M_dK_min_mB")
                                    Me.Mdk_max_mB = getAttrValuedbl(myNodeList.Item(counters), "M_dK_max_mB")
                                    ' M_dR
                                    Me.MdR = getAttrValuedbl(myNodeList.Item(counters), "M_dR")
                                    Me.MdR_min = getAttrValuedbl(myNodeList.Item(counters), "M_dR_min")
                                    Me.MdR_max = getAttrValuedbl(myNodeList.Item(counters), "M_dR_max")
                                    ' mB abfragen
                                    Me.MdR_mB = getAttrValuedbl(myNodeList.Item(counters), "M_dR_mB")
                                    Me.MdR_min_mB = getAttrValuedbl(myNodeList.Item(counters), "M_dR_min_mB")
                                    Me.MdR_max_mB = getAttrValuedbl(myNodeList.Item(counters), "M_dR_max_mB")

                                End If
                            Next counters
                        End If
                    End If
                End If
            Next cntr
        End If
        myCadData = objCalcXML.GetElementsByTagName("Toleranzen")
        If (Not myCadData.Item(0) Is Nothing) Then
            For cntr = 0 To myCadData.Count - 1
                ' Quality and F_beta come from the Toleranzen node whose parent nr matches gearnr.
                ' Unlike the Pruefmasse and material reads, the parent's element name is not
                ' checked here.
                If myCadData.Item(cntr).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr Then
                    Me.quality = getAttrValue(myCadData.Item(cntr), "qualitaet")
                    Me.F_beta = getAttrValuedbl(myCadData.Item(cntr), "F_beta")
                End If
            Next cntr
        End If
        myCadData = objCalcXML.GetElementsByTagName("material")
        If (Not myCadData.Item(0) Is Nothing) Then
            For cntr = 0 To myCadData.Count - 1
                If (myCadData.Item(cntr).ParentNode.Name = "Gear" AndAlso myCadData.Item(cntr).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr) Then
                    myrow = myCadData.Item(cntr)
                    ' Walking the element's own attributes means a field is touched only when its
                    ' attribute is present. For example, a material element without Hardness
                    ' leaves Hardness unchanged.
                    If myrow.Attributes.Count > 0 Then
                        For counters = 0 To myrow.Attributes.Count - 1
                            Dim attributeName As String = myrow.Attributes.Item(counters).Name
                            If attributeName = "name" Then
                                Me.material_name = getAttrValue(myCadData.Item(cntr), "name")
                            ElseIf attributeName = "Hardness" Then
                                Me.Hardness = getAttrValuedbl(myCadData.Item(cntr), "Hardness")
                            ElseIf attributeName = "HardnessUnit" Then
                                Me.Hardness_Unit = getAttrValue(myCadData.Item(cntr), "HardnessUnit")
                            ElseIf attributeName = "sDINTreatmentType" Then
                                Me.DINTreatmentType = getAttrValue(myCadData.Item(cntr), "sDINTreatmentType")
                            End If
                        Next counters
                    End If
                End If
            Next cntr
        End If
        myCadData = objCalcXML.GetElementsByTagName("tragfaehigkeit")
        If (Not myCadData.Item(0) Is Nothing) Then
            For cntr = 0 To myCadData.Count - 1
                If (myCadData.Item(cntr).ParentNode.Name = "Gear" AndAlso myCadData.Item(cntr).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr) Then
                    myrow = myCadData.Item(cntr)
                    ' Same attribute walk as for material: rho_F and the two roughness fields
                    ' change only when their attributes exist.
                    If myrow.Attributes.Count > 0 Then
                        For counters = 0 To myrow.Attributes.Count - 1
                            Dim attributeName As String = myrow.Attributes.Item(counters).Name
                            If attributeName = "rho_F" Then
                                Me.rho_F = getAttrValuedbl(myCadData.Item(cntr), "rho_F")
                            ElseIf attributeName = "rauhtiefeFlanke" Then
                                Me.rauhtiefeFlanke = getAttrValuedbl(myCadData.Item(cntr), "rauhtiefeFlanke")
                            ElseIf attributeName = "rauhtiefeFuss" Then
                                Me.rauhtiefeFuss = getAttrValuedbl(myCadData.Item(cntr), "rauhtiefeFuss")
                            End If
                        Next counters
                    End If
                    ' Besides its attributes, the tragfaehigkeit element may hold a CaseDepth
                    ' child whose Flank child carries Eht_H. Other children are ignored.
                    myNodeList = myCadData.Item(cntr).ChildNodes
                    If (Not myNodeList.Item(0) Is Nothing) Then
                        For counters = 0 To myNodeList.Count - 1
                            If myNodeList.Item(counters).Name = "CaseDepth" Then
                                nodelist1 = myNodeList.Item(counters).ChildNodes
                                If (Not nodelist1.Item(0) Is Nothing) Then
                                    For cntr3 = 0 To nodelist1.Count - 1
                                        If nodelist1.Item(cntr3).Name = "Flank" Then
                                            Me.EHT_H = getAttrValuedbl(nodelist1.Item(cntr3), "Eht_H")
                                        End If
                                    Next cntr3
                                End If
                            End If
                        Next counters
                    End If
                End If
            Next cntr
        End If
        myCadData = objCalcXML.GetElementsByTagName("GearPair")
        ' For a GearPair calculation the first GearPair element supplies a, and its Pruefmasse
        ' child supplies A_ae, A_ai, j_ti and j_te, whatever gearnr is.
        If Me.type = "GearPair" Then
            If (Not myCadData.Item(0) Is Nothing) Then
                Me.a = getAttrValuedbl(myCadData.Item(0), "a")
                myNodeList = myCadData.Item(0).ChildNodes
                If (Not myNodeList.Item(0) Is Nothing) Then
                    For counters = 0 To myNodeList.Count - 1
                        If myNodeList.Item(counters).Name = "Pruefmasse" Then
                            Me.A_ae = getAttrValuedbl(myNodeList.Item(counters), "A_ae")
                            Me.A_ai = getAttrValuedbl(myNodeList.Item(counters), "A_ai")
                            Me.j_ti = getAttrValuedbl(myNodeList.Item(counters), "j_ti")
                            Me.j_te = getAttrValuedbl(myNodeList.Item(counters), "j_te")
                        End If
                    Next counters
                End If
            End If
        ElseIf Not myCadData Is Nothing Then
            ' Gear 0 uses Sun - Planet as its primary pair and Planet - Annulus as its secondary
            ' pair.
            If gearnr = 0 Then
                For cntr = 0 To myCadData.Count - 1
                    If Not myCadData.Item(cntr) Is Nothing Then
                        If myCadData.Item(cntr).Attributes.GetNamedItem("pair").Value = "Sun - Planet" Then
                            Me.a = getAttrValuedbl(myCadData.Item(cntr), "a")
                            myNodeList = myCadData.Item(cntr).ChildNodes
                            If (Not myNodeList.Item(0) Is Nothing) Then
                                For counters = 0 To myNodeList.Count - 1
                                    If myNodeList.Item(counters).Name = "Pruefmasse" Then
                                        Me.A_ae = getAttrValuedbl(myNodeList.Item(counters), "A_ae")
                                        Me.A_ai = getAttrValuedbl(myNodeList.Item(counters), "A_ai")
                                        Me.j_ti = getAttrValuedbl(myNodeList.Item(counters), "j_ti")
                                        Me.j_te = getAttrValuedbl(myNodeList.Item(counters), "j_te")
                                    End If
                                Next counters
                            End If
                        ElseIf myCadData.Item(cntr).Attributes.GetNamedItem("pair").Value = "Planet - Annulus" Then
                            Me.a2 = getAttrValuedbl(myCadData.Item(cntr), "a")
                        End If
                    End If
                Next cntr
            ElseIf gearnr = 1 Then
                ' Gear 1 follows exactly the same rules as gear 0.
                For cntr = 0 To myCadData.Count - 1
                    If Not myCadData.Item(cntr) Is Nothing Then
                        If myCadData.Item(cntr).Attributes.GetNamedItem("pair").Value = "Sun - Planet" Then
                            Me.a = getAttrValuedbl(myCadData.Item(cntr), "a")
                            myNodeList = myCadData.Item(cntr).ChildNodes
                            If (Not myNodeList.Item(0) Is Nothing) Then
                                For counters = 0 To myNodeList.Count - 1
                                    If myNodeList.Item(counters).Name = "Pruefmasse" Then
                                        Me.A_ae = getAttrValuedbl(myNodeList.Item(counters), "A_ae")
                                        Me.A_ai = getAttrValuedbl(myNodeList.Item(counters), "A_ai")
                                        Me.j_ti = getAttrValuedbl(myNodeList.Item(counters), "j_ti")
                                        Me.j_te = getAttrValuedbl(myNodeList.Item(counters), "j_te")
                                    End If
                                Next counters
                            End If
                        ElseIf myCadData.Item(cntr).Attributes.GetNamedItem("pair").Value = "Planet - Annulus" Then
                            Me.a2 = getAttrValuedbl(myCadData.Item(cntr), "a")
                        End If
                    End If
                Next cntr
            Else   ' gearnr=2   -------------------------------------------------------------------------------------
                ' For gear 2, and any other gearnr, the roles swap: Planet - Annulus is primary
                ' and Sun - Planet goes to a2.
                For cntr = 0 To myCadData.Count - 1
                    If Not myCadData.Item(cntr) Is Nothing Then
                        If myCadData.Item(cntr).Attributes.GetNamedItem("pair").Value = "Planet - Annulus" Then
                            Me.a = getAttrValuedbl(myCadData.Item(cntr), "a")
                            myNodeList = myCadData.Item(cntr).ChildNodes
                            If (Not myNodeList.Item(0) Is Nothing) Then
                                For counters = 0 To myNodeList.Count - 1
                                    If myNodeList.Item(counters).Name = "Pruefmasse" Then
                                        Me.A_ae = getAttrValuedbl(myNodeList.Item(counters), "A_ae")
                                        Me.A_ai = getAttrValuedbl(myNodeList.Item(counters), "A_ai")
                                        Me.j_ti = getAttrValuedbl(myNodeList.Item(counters), "j_ti")
                                        Me.j_te = getAttrValuedbl(myNodeList.Item(counters), "j_te")
                                    End If
                                Next counters
                            End If
                        ElseIf myCadData.Item(cntr).Attributes.GetNamedItem("pair").Value = "Sun - Planet" Then
                            Me.a2 = getAttrValuedbl(myCadData.Item(cntr), "a")
                        End If
                    End If
                Next cntr
            End If
        End If
        ' Retrieve CAD data

        myCadData = objCalcXML.GetElementsByTagName("CADDATA")
        ' When there is no CADDATA element, the CAD nodes are still scanned below.
        If (myCadData.Item(0) Is Nothing) Then
            ' falls kein CADDATA vorhanden, wenigstens daten aus CAD Knoten überprüfen
            myCadData = objCalcXML.GetElementsByTagName("CAD")
        Else
            myCadData = objCalcXML.GetElementsByTagName("CAD")
            myFoundCadData = False
            ' With CADDATA present, this loop checks whether any CAD node of this gear has
            ' children.
            For cntr = 0 To myCadData.Count - 1
                If myCadData.Item(cntr).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr And myCadData.Item(cntr).HasChildNodes = True Then
                    myFoundCadData = True
                End If
            Next cntr
            ' If none has, a CADDATA Version above 1.1, as parsed by Val, ends the call with a
            ' message and a False result. With Version 1.1 or lower the scan continues, but it
            ' finds no child lists, so SetData still returns False and no points are built.
            If myFoundCadData = False Then
                myCadData = objCalcXML.GetElementsByTagName("CADDATA")
                If Val(myCadData.Item(0).Attributes.GetNamedItem("Version").Value) > 1.1 Then
                    MsgBox(lang.getText("msg_CAD_format_changed"))
                    Exit Function
                End If
            End If
        End If

        ' All node lists start as Nothing, so a section missing from the CAD node is simply
        ' skipped below.
        myKKStartnodes = Nothing
        myKKEndnodes = Nothing
        FL1Nodes = Nothing
        FUNodes = Nothing
        KK1Nodes = Nothing
        myKKKoordinaten = Nothing
        FL2Nodes = Nothing
        myFeetKoordinaten = Nothing
        myFlankKoordinaten = Nothing
        KK2Nodes = Nothing

        If Not myCadData.Item(0) Is Nothing Then
            For cntr = 0 To myCadData.Count - 1
                ' Each recognised child of a matching CAD node with children stores its own child
                ' list. When several CAD nodes match, a later one replaces the lists whose names
                ' it shares.
                If myCadData.Item(cntr).ParentNode.Attributes.GetNamedItem("nr").Value = gearnr And myCadData.Item(cntr).HasChildNodes = True Then
                    For cntr3 = 0 To myCadData.Item(cntr).ChildNodes.Count - 1
                        If myCadData.Item(cntr).ChildNodes.Item(cntr3).Name = "Kopfgerade" Then
                            myKKStartnodes = myCadData.Item(cntr).ChildNodes.Item(cntr3).ChildNodes
                        End If
                        If myCadData.Item(cntr).ChildNodes.Item(cntr3).Name = "Kopfabrundung" Then
                            myKKEndnodes = myCadData.Item(cntr).ChildNodes.Item(cntr3).ChildNodes
                        End If
                        If myCadData.Item(cntr).ChildNodes.Item(cntr3).Name = "Protuberanzgerade" Then
                            FL1Nodes = myCadData.Item(cntr).ChildNodes.Item(cntr3).ChildNodes
                        End If
                        If myCadData.Item(cntr).ChildNodes.Item(cntr3).Name = "Hauptschneide" Then
                            FUNodes = myCadData.Item(cntr).ChildNodes.Item(cntr3).ChildNodes
                            ' Finding Hauptschneide is what makes SetData return True and build
                            ' the point lists. The source document is kept in XML_Data only in
                            ' this case.
                            myPointFoundAtStart = True
                            XML_Data = objCalcXML
                        End If
                        If myCadData.Item(cntr).ChildNodes.Item(cntr3).Name = "Kopfkantenerzeuger" Then
                            KK1Nodes = myCadData.Item(cntr).ChildNodes.Item(cntr3).ChildNodes
                        End If
                        If myCadData.Item(cntr).ChildNodes.Item(cntr3).Name = "Kopfkantenbruch" Then
                            myKKKoordinaten = myCadData.Item(cntr).ChildNodes.Item(cntr3).ChildNodes
                        End If
                        If myCadData.Item(cntr).ChildNodes.Item(cntr3).Name = "PunktAmKopfkreis" Then
                            KK2Nodes = myCadData.Item(cntr).ChildNodes.Item(cntr3).ChildNodes
                        End If
                        If myCadData.Item(cntr).ChildNodes.Item(cntr3).Name = "Kopffase" Then
                            FL2Nodes = myCadData.Item(cntr).ChildNodes.Item(cntr3).ChildNodes
                        End If
                        If myCadData.Item(cntr).ChildNodes.Item(cntr3).Name = "ZusatzPunkteKopffase" Then
                            myFlankKoordinaten = myCadData.Item(cntr).ChildNodes.Item(cntr3).ChildNodes
                        End If
                        If myCadData.Item(cntr).ChildNodes.Item(cntr3).Name = "ZusatzPunkteKopfgerade" Then
                            myFeetKoordinaten = myCadData.Item(cntr).ChildNodes.Item(cntr3).ChildNodes
                        End If
                    Next cntr3
                End If
            Next cntr
            ' The foot arrays start with one empty slot at index 0. A first section with no points
            ' therefore still leaves UBound at 0, and the next section writes into slot 0.
            cntr2 = 0
            ReDim Preserve myFeetKoordinatenArrayS(cntr2)
            ReDim Preserve myFeetKoordinatenArrayE(cntr2)
            ' Foot chain, in this order: Kopfgerade, ZusatzPunkteKopfgerade, Kopfabrundung,
            ' Kopffase, ZusatzPunkteKopffase, Protuberanzgerade. Each node goes into the S array
            ' as read and into the E array with x negated, at the same index.
            If Not myKKStartnodes Is Nothing Then
                For Each myKKStart In myKKStartnodes
                    myFeetSPoint = New ClGearPoint
                    myFeetEPoint = New ClGearPoint
                    ReDim Preserve myFeetKoordinatenArrayS(cntr2)
                    ReDim Preserve myFeetKoordinatenArrayE(cntr2)
                    myPointArrayFeet(0) = getAttrValuedbl(myKKStart, "x")
                    myPointArrayFeet(1) = getAttrValuedbl(myKKStart, "y")
                    ' CopyArray gives each point its own pair, because myPointArrayFeet is reused
                    ' and negated in place straight afterwards.
                    myFeetSPoint.PointK = CopyArray(myPointArrayFeet)
                    myPointArrayFeet(0) = myPointArrayFeet(0) * -1
                    myFeetEPoint.PointK = CopyArray(myPointArrayFeet)
                    myFeetKoordinatenArrayS(cntr2) = myFeetSPoint
                    myFeetKoordinatenArrayE(cntr2) = myFeetEPoint
                    cntr2 = cntr2 + 1
                Next myKKStart
            End If
            If Not myFeetKoordinaten Is Nothing Then
                ' Before a further section is appended, the index steps back by one, so the
                ' section's first point overwrites the previous section's last point. Example:
                ' Kopfgerade with 3 points fills indexes 0 to 2; 2 more points then land at 2 and
                ' 3, giving 4 entries. There is no step back while the arrays hold only index 0.
                If myFeetKoordinaten.Count > 0 And UBound(myFeetKoordinatenArrayS) > 0 Then
                    cntr2 = cntr2 - 1
                End If
                For Each myKKStart In myFeetKoordinaten
                    myFeetSPoint = New ClGearPoint
                    myFeetEPoint = New ClGearPoint
                    ReDim Preserve myFeetKoordinatenArrayS(cntr2)
                    ReDim Preserve myFeetKoordinatenArrayE(cntr2)
                    myPointArrayFeet(0) = getAttrValuedbl(myKKStart, "x")
                    myPointArrayFeet(1) = getAttrValuedbl(myKKStart, "y")
                    myFeetSPoint.PointK = CopyArray(myPointArrayFeet)
                    myPointArrayFeet(0) = myPointArrayFeet(0) * -1
                    myFeetEPoint.PointK = CopyArray(myPointArrayFeet)
                    myFeetKoordinatenArrayS(cntr2) = myFeetSPoint
                    myFeetKoordinatenArrayE(cntr2) = myFeetEPoint
                    cntr2 = cntr2 + 1
                Next myKKStart
            End If
            ' Kopfabrundung continues the foot chain with the same step back and append.
            If Not myKKEndnodes Is Nothing Then
                If myKKEndnodes.Count > 0 And UBound(myFeetKoordinatenArrayS) > 0 Then
                    cntr2 = cntr2 - 1
                End If
                For Each myKKStart In myKKEndnodes
                    myFeetSPoint = New ClGearPoint
                    myFeetEPoint = New ClGearPoint
                    ReDim Preserve myFeetKoordinatenArrayS(cntr2)
                    ReDim Preserve myFeetKoordinatenArrayE(cntr2)
                    myPointArrayFeet(0) = getAttrValuedbl(myKKStart, "x")
                    myPointArrayFeet(1) = getAttrValuedbl(myKKStart, "y")
                    myFeetSPoint.PointK = CopyArray(myPointArrayFeet)
                    myPointArrayFeet(0) = myPointArrayFeet(0) * -1
                    myFeetEPoint.PointK = CopyArray(myPointArrayFeet)                 'setting up the evolvente arrays
                    myFeetKoordinatenArrayS(cntr2) = myFeetSPoint          'adding the evolvente arrays
                    myFeetKoordinatenArrayE(cntr2) = myFeetEPoint
                    cntr2 = cntr2 + 1
                Next myKKStart
            End If
            ' Kopffase follows with the same overlap rule.
            If Not FL2Nodes Is Nothing Then
                If FL2Nodes.Count > 0 And UBound(myFeetKoordinatenArrayS) > 0 Then
                    cntr2 = cntr2 - 1
                End If
                For Each myKKStart In FL2Nodes
                    myFeetSPoint = New ClGearPoint
                    myFeetEPoint = New ClGearPoint
                    ReDim Preserve myFeetKoordinatenArrayS(cntr2)
                    ReDim Preserve myFeetKoordinatenArrayE(cntr2)
                    myPointArrayFeet(0) = getAttrValuedbl(myKKStart, "x")
                    myPointArrayFeet(1) = getAttrValuedbl(myKKStart, "y")
                    myFeetSPoint.PointK = CopyArray(myPointArrayFeet)
                    myPointArrayFeet(0) = myPointArrayFeet(0) * -1
                    myFeetEPoint.PointK = CopyArray(myPointArrayFeet)                 'setting up the evolvente arrays
                    myFeetKoordinatenArrayS(cntr2) = myFeetSPoint          'adding the evolvente arrays
                    myFeetKoordinatenArrayE(cntr2) = myFeetEPoint
                    cntr2 = cntr2 + 1
                Next myKKStart
            End If
            ' ZusatzPunkteKopffase follows with the same overlap rule.
            If Not myFlankKoordinaten Is Nothing Then
                If myFlankKoordinaten.Count > 0 And UBound(myFeetKoordinatenArrayS) > 0 Then
                    cntr2 = cntr2 - 1
                End If
                For Each myKKStart In myFlankKoordinaten
                    myFeetSPoint = New ClGearPoint
                    myFeetEPoint = New ClGearPoint
                    ReDim Preserve myFeetKoordinatenArrayS(cntr2)
                    ReDim Preserve myFeetKoordinatenArrayE(cntr2)
                    myPointArrayFeet(0) = getAttrValuedbl(myKKStart, "x")
                    myPointArrayFeet(1) = getAttrValuedbl(myKKStart, "y")
                    myFeetSPoint.PointK = CopyArray(myPointArrayFeet)
                    myPointArrayFeet(0) = myPointArrayFeet(0) * -1
                    myFeetEPoint.PointK = CopyArray(myPointArrayFeet)                 'setting up the evolvente arrays
                    myFeetKoordinatenArrayS(cntr2) = myFeetSPoint          'adding the evolvente arrays
                    myFeetKoordinatenArrayE(cntr2) = myFeetEPoint
                    cntr2 = cntr2 + 1
                Next myKKStart
            End If
            ' Protuberanzgerade is the last foot section. Its final point becomes the reference
            ' for the flank chain.
            If Not FL1Nodes Is Nothing Then
                If FL1Nodes.Count > 0 And UBound(myFeetKoordinatenArrayS) > 0 Then
                    cntr2 = cntr2 - 1
                End If
                For Each myKKStart In FL1Nodes
                    myFeetSPoint = New ClGearPoint
                    myFeetEPoint = New ClGearPoint
                    ReDim Preserve myFeetKoordinatenArrayS(cntr2)
                    ReDim Preserve myFeetKoordinatenArrayE(cntr2)
                    myPointArrayFeet(0) = getAttrValuedbl(myKKStart, "x")
                    myPointArrayFeet(1) = getAttrValuedbl(myKKStart, "y")
                    myFeetSPoint.PointK = CopyArray(myPointArrayFeet)
                    myPointArrayFeet(0) = myPointArrayFeet(0) * -1
                    myFeetEPoint.PointK = CopyArray(myPointArrayFeet)                 'setting up the evolvente arrays
                    myFeetKoordinatenArrayS(cntr2) = myFeetSPoint          'adding the evolvente arrays
                    myFeetKoordinatenArrayE(cntr2) = myFeetEPoint
                    cntr2 = cntr2 + 1
                Next myKKStart
            End If
            ' myPointArrayFeet still holds the last foot point read, with x negated. Negating it
            ' again makes the reference equal that point's own coordinates. With no foot points at
            ' all, the reference is the origin.
            myFeetReference(0) = myPointArrayFeet(0) * -1
            myFeetReference(1) = myPointArrayFeet(1)
            If Not FUNodes Is Nothing Then
                ' Flank chain: Hauptschneide points go into their own arrays, starting again at
                ' index 0.
                cntr2 = 0
                NumFeetPointsArray = 0
                For Each myKKStart In FUNodes
                    myPointArrayFeet(0) = getAttrValuedbl(myKKStart, "x")
                    myPointArrayFeet(1) = getAttrValuedbl(myKKStart, "y")
                    ' Hauptschneide points are taken from the first node that equals the reference
                    ' exactly, and from the third node on in any case. For nodes P0 to P4 with P0
                    ' or P1 equal to the reference, the list gets P0 or P1 to P4. With no match, it
                    ' gets P2 to P4.
                    If (myPointArrayFeet(0) = myFeetReference(0) And myPointArrayFeet(1) = myFeetReference(1)) Or cntr2 > 0 Or NumFeetPointsArray > 1 Then
                        myFeetSPoint = New ClGearPoint
                        myFeetEPoint = New ClGearPoint
                        ReDim Preserve myFlankKoordinatenArrayS(cntr2)
                        ReDim Preserve myFlankKoordinatenArrayE(cntr2)
                        myFeetSPoint.PointK = CopyArray(myPointArrayFeet)
                        myPointArrayFeet(0) = myPointArrayFeet(0) * -1
                        myFeetEPoint.PointK = CopyArray(myPointArrayFeet)             'setting up the evolvente arrays
                        myFlankKoordinatenArrayS(cntr2) = myFeetSPoint      'adding the evolvente arrays
                        myFlankKoordinatenArrayE(cntr2) = myFeetEPoint
                        cntr2 = cntr2 + 1
                    End If
                    ' The count advances for every node, so from the third node on every point is
                    ' taken whether or not the reference was matched.
                    NumFeetPointsArray = NumFeetPointsArray + 1
                Next myKKStart
            End If


            ' Kopfkantenerzeuger points continue the flank chain. The index steps back once, so
            ' the first of them overwrites the last Hauptschneide point.
            If Not KK1Nodes Is Nothing Then
                If KK1Nodes.Count > 0 Then
                    cntr2 = cntr2 - 1
                End If
                For Each myKKStart In KK1Nodes
                    myFeetSPoint = New ClGearPoint
                    myFeetEPoint = New ClGearPoint
                    ReDim Preserve myFlankKoordinatenArrayS(cntr2)
                    ReDim Preserve myFlankKoordinatenArrayE(cntr2)
                    myPointArrayFeet(0) = getAttrValuedbl(myKKStart, "x")
                    myPointArrayFeet(1) = getAttrValuedbl(myKKStart, "y")
                    myFeetSPoint.PointK = CopyArray(myPointArrayFeet)
                    myPointArrayFeet(0) = myPointArrayFeet(0) * -1
                    myFeetEPoint.PointK = CopyArray(myPointArrayFeet)             'setting up the evolvente arrays
                    myFlankKoordinatenArrayS(cntr2) = myFeetSPoint       'adding the evolvente arrays
                    myFlankKoordinatenArrayE(cntr2) = myFeetEPoint
                    cntr2 = cntr2 + 1
                Next myKKStart
            End If
            If Not myKKKoordinaten Is Nothing Then
                ' Kopfkantenbruch points form their own array pair, starting again at index 0.
                cntr2 = 0
                For Each myKKStart In myKKKoordinaten
                    myFeetSPoint = New ClGearPoint
                    myFeetEPoint = New ClGearPoint
                    ReDim Preserve myKKpS(cntr2)
                    ReDim Preserve myKKpE(cntr2)
                    myPointArrayFeet(0) = getAttrValuedbl(myKKStart, "x")
                    myPointArrayFeet(1) = getAttrValuedbl(myKKStart, "y")
                    myFeetSPoint.PointK = CopyArray(myPointArrayFeet)
                    myPointArrayFeet(0) = myPointArrayFeet(0) * -1
                    myFeetEPoint.PointK = CopyArray(myPointArrayFeet)
                    myKKpS(cntr2) = myFeetSPoint
                    myKKpE(cntr2) = myFeetEPoint
                    cntr2 = cntr2 + 1
                Next myKKStart
                ' d_kkp is the diameter through the last point read: 2·sqrt(x² + y²). The earlier
                ' sign flip on x has no effect because x is squared. Example: (3, 4) gives 10.
                d_kkp = 2 * Math.Sqrt(myPointArrayFeet(1) * myPointArrayFeet(1) + myPointArrayFeet(0) * myPointArrayFeet(0))
            End If
            If Not KK2Nodes Is Nothing Then
                ' Each PunktAmKopfkreis point replaces d_kkp in the same way, so the last one
                ' wins.
                For Each myKKStart In KK2Nodes
                    myPointArrayFeet(0) = getAttrValuedbl(myKKStart, "x")
                    myPointArrayFeet(1) = getAttrValuedbl(myKKStart, "y")
                    d_kkp = 2 * Math.Sqrt(myPointArrayFeet(1) * myPointArrayFeet(1) + myPointArrayFeet(0) * myPointArrayFeet(0)) 'Punkt6.X
                Next myKKStart
            End If
        End If
        If myPointFoundAtStart = True Then
            ' createFeetSpline runs first because createFlankSpline compares against FUarray's
            ' first point and copies its first and last points.
            createFeetSpline(myFeetKoordinatenArrayS, myFeetKoordinatenArrayE)
            createFlankSpline(myFlankKoordinatenArrayS, myFlankKoordinatenArrayE)
            ' createKK reads indexes 0 and 1 of both arrays, so whenever KK is set, the
            ' Kopfkantenbruch section needs at least two nodes.
            If KK = True Then
                createKK(myKKpS, myKKpE)
            End If
        End If
        '....................................
        '   create splines for plotting
        '....................................
        SetData = myPointFoundAtStart
    End Function

    ''' <summary>
    ''' Each assignment to KK1array or KK2array appends one point. KK1array therefore receives
    ''' KKp1(1) then KKp1(0), and KK2array receives KKp2(0) then KKp2(1). The result is the pair as
    ''' read in reverse order, and the mirrored pair in read order.
    ''' </summary>
    Private Sub createKK(ByRef KKp1() As ClGearPoint, ByRef KKp2() As ClGearPoint)
        '-------------------------------------------------------------
        '       create KK-curve
        '------------------------------------------------------------

        KK1array = KKp1(1)    'switching the coordinates
        KK1array = KKp1(0)
        KK2array = KKp2(0)
        KK2array = KKp2(1)
    End Sub

    ''' <summary>
    ''' Builds the foot list from feetpoints1 alone, walking it from its last index down to 0. A
    ''' point is kept when it lies at least accuracy away from the last kept point, and each kept
    ''' point is appended to feetpoints and FUarray. The mirror image of the kept points is appended
    ''' after them, so FUarray runs from the end of the foot chain to its start and back along the
    ''' other side.
    ''' </summary>
    Private Sub createFeetSpline(ByRef feetpoints1() As ClGearPoint, ByRef feetpoints2() As ClGearPoint)
        Dim cntr, point As Object
        Dim pointCount As Short
        Dim lastXfu As Object = Nothing
        Dim lastYfu As Double
        Dim FUpoint(1) As Double

        '----------------------------------------------------------------------------------------------
        '               searching for end point feet
        '----------------------------------------------------------------------------------------------
        cntr = UBound(feetpoints1)
        pointCount = 0
        Dim lastPointFound As Boolean = False
        ' For Each only counts iterations. cntr is the real index and runs from UBound down to 0.
        For Each point In feetpoints1
            ' The distance test starts with the second point, since the first has nothing to
            ' compare with and is always kept. Example: if indexes 3 and 2 lie closer than
            ' accuracy, 3 is kept and 2 is skipped, and 1 is then measured against 3.
            If pointCount > 0 Then
                If Math.Sqrt((feetpoints1(cntr).x - lastXfu) ^ 2 + (feetpoints1(cntr).y - lastYfu) ^ 2) < accuracy Then
                    lastPointFound = True
                End If
                ' Index 0 is always kept, even when it lies within accuracy of the previous kept
                ' point, so the start of the chain is never dropped.
                If cntr = 0 Then
                    lastPointFound = False
                End If
            End If
            If Not lastPointFound Then
                lastXfu = feetpoints1(cntr).x
                lastYfu = feetpoints1(cntr).y
                lastPointFound = False
                ReDim Preserve Me.feetpoints(pointCount)
                Me.feetpoints(pointCount) = feetpoints1(cntr)
                Me.FUarray = Me.feetpoints(pointCount)
                pointCount = pointCount + 1
            Else
                ' A skipped point leaves lastXfu and lastYfu unchanged, so the next point is
                ' measured against the last kept one.
                lastPointFound = False
            End If
            cntr = cntr - 1
        Next point
        cntr = 1
        lastPointFound = False
        ' The mirrored half starts at pointCount - 2, so the last kept point is not repeated and
        ' forms the turning point. With kept points A, B, C, the list becomes A, B, C, B mirrored,
        ' A mirrored.
        For cntr = (pointCount - 2) To 0 Step -1
            ' Only x changes sign and y stays as it is, so the copy is mirrored about the y axis.
            ' With a single kept point the loop runs zero times.
            FUpoint(0) = (-1) * Me.feetpoints(cntr).x
            FUpoint(1) = Me.feetpoints(cntr).y
            Dim newPoint As ClGearPoint = New ClGearPoint
            newPoint.PointK = CopyArray(FUpoint)
            ReDim Preserve Me.feetpoints(pointCount)
            Me.feetpoints(pointCount) = newPoint
            Me.FUarray = Me.feetpoints(pointCount)
            pointCount = pointCount + 1
        Next cntr


    End Sub

    ''' <summary>
    ''' Builds FL1array from flankpoints1 and FL2array from flankpoints2, dropping points that lie
    ''' closer than accuracy to the last kept one. FL1 takes flankpoints1 from its last index down
    ''' to 0; FL2 takes flankpoints2 from index 0 up. If the last kept flank point does not equal
    ''' the first foot point exactly, the foot list's first and last points are added as joining
    ''' points. FUarray must already be filled.
    ''' </summary>
    Private Sub createFlankSpline(ByRef flankpoints1() As ClGearPoint, ByRef flankpoints2() As ClGearPoint)    'create flankspline
        Dim cntr, point As Object
        Dim cntr2 As Short
        Dim FLpointsS(1) As Double
        Dim lastXfl As Object
        Dim lastYfl As Double
        Dim FLpoints As ClGearPoint
        Dim FLfls() As ClGearPoint = Nothing

        '----------------------------------------------------------------------------------------------
        '                    creating flank points
        '----------------------------------------------------------------------------------------------

        lastXfl = Nothing
        cntr = UBound(flankpoints1)    'getting the starting point of evolvente
        cntr2 = 0
        Dim lastPointFound As Boolean
        For Each point In flankpoints1
            lastPointFound = False
            ' Unlike createFeetSpline, index 0 gets no special case here. It is dropped if it lies
            ' within accuracy of the previous kept point.
            If Math.Sqrt((flankpoints1(cntr).x - lastXfl) ^ 2 + (flankpoints1(cntr).y - lastYfl) ^ 2) < accuracy Then
                lastPointFound = True
            End If
            ' The first point visited, the last index, is always kept. lastXfl starts as Nothing,
            ' so the distance computed for it has no meaning and is overridden here.
            If cntr = UBound(flankpoints1) Then
                lastPointFound = False
            End If
            If Not lastPointFound Then     'saving the first of the section
                lastXfl = flankpoints1(cntr).x
                lastYfl = flankpoints1(cntr).y
                FLpoints = New ClGearPoint
                ReDim Preserve FLfls(cntr2)
                FLpointsS(0) = flankpoints1(cntr).x
                FLpointsS(1) = flankpoints1(cntr).y
                FLpoints.PointK = CopyArray(FLpointsS)
                FLfls(cntr2) = FLpoints
                cntr2 = cntr2 + 1
            End If
            cntr = cntr - 1
        Next point

        cntr = 0
        ' Kept points are appended to FL1array in the order they were kept, from the highest index
        ' down.
        For Each point In FLfls
            Me.FL1array = point
        Next point
        ' Exact comparison of FUarray's first point with the last kept flank point. On a mismatch,
        ' FL1array gets the foot start as its last point, and FL2array starts with the foot list's
        ' last point. That point then becomes the reference for the duplicate test on
        ' flankpoints2.
        If Not (FUarray(0).x = FLfls(UBound(FLfls)).x And FUarray(0).y = FLfls(UBound(FLfls)).y) Then
            Me.FL1array = Me.FUarray(0)
            Me.FL2array = FUarray(UBound(FUarray))
            lastXfl = FUarray(UBound(FUarray)).x
            lastYfl = FUarray(UBound(FUarray)).y
        End If
        cntr = 0
        ' flankpoints2 is walked forward from index 0, so FL2 runs in the opposite direction to
        ' FL1. Without the mismatch above, lastXfl and lastYfl still hold the last kept point of
        ' flankpoints1.
        For Each point In flankpoints2
            lastPointFound = False
            If Math.Sqrt((flankpoints2(cntr).x - lastXfl) ^ 2 + (flankpoints2(cntr).y - lastYfl) ^ 2) < accuracy Then
                lastPointFound = True
            End If
            If Not lastPointFound Then      'saving the last of the section
                lastXfl = flankpoints2(cntr).x
                lastYfl = flankpoints2(cntr).y
                Me.FL2array = point
            ElseIf cntr = UBound(flankpoints2) Then
                Me.FL2array(UBound(FL2array)).x = point.x
                Me.FL2array(UBound(FL2array)).y = point.y
            End If
            cntr = cntr + 1
        Next point
    End Sub


    ''' <summary>
    ''' Reading returns CopyArray of the backing list. Assigning a point appends a new point built
    ''' from the value's x and y. The Static counter shares the field's name but keeps its own value
    ''' for the life of the instance, so repeated assignments keep appending.
    ''' </summary>
    Public Property FL1array As Object
        Get
            FL1array = CopyArray(intFL1array)
        End Get
        Set(ByVal value As Object)
            ' The counter starts as Nothing. The late-bound ReDim and the addition treat it as 0,
            ' so the first point goes to index 0 and the count becomes 1.
            Static FL1length As Object
            Dim tempFLP As ClGearPoint = New ClGearPoint
            Dim tempPointArray(1) As Double
            ' Only x and y of the value are read, late bound through Object. The stored point is a
            ' new object, so later changes to the passed point don't reach the list.
            tempPointArray(0) = value.x : tempPointArray(1) = value.y
            tempFLP.pointK = CopyArray(tempPointArray)
            ReDim Preserve Me.intFL1array(FL1length)
            Me.intFL1array(FL1length) = tempFLP
            FL1length = FL1length + 1
            ' Me.FL1length is the field and the unqualified name is the Static local, so this line
            ' publishes the count.
            Me.FL1length = FL1length
        End Set
    End Property

    ''' <summary>
    ''' Same append-on-assign pattern as FL1array, with its own counter copied to FL2length.
    ''' </summary>
    Public Property FL2array As Object
        Get
            FL2array = CopyArray(intFL2array)
        End Get
        Set(ByVal value As Object)
            Static FL2length As Object
            Dim tempFLP As ClGearPoint = New ClGearPoint
            Dim tempPointArray(1) As Double
            tempPointArray(0) = value.x : tempPointArray(1) = value.y
            tempFLP.pointK = CopyArray(tempPointArray)
            ReDim Preserve Me.intFL2array(FL2length)
            Me.intFL2array(FL2length) = tempFLP
            FL2length = FL2length + 1
            Me.FL2length = FL2length
        End Set
    End Property
    ''' <summary>
    ''' Same pattern, with the count copied to FUlength. createFeetSpline fills this list and
    ''' createFlankSpline reads its first and last entries.
    ''' </summary>
    Public Property FUarray As Object
        Get
            FUarray = CopyArray(intFUarray)
        End Get
        Set(ByVal value As Object)
            Static FUlength As Object
            Dim tempFLP As ClGearPoint = New ClGearPoint
            Dim tempPointArray(1) As Double
            tempPointArray(0) = value.x : tempPointArray(1) = value.y
            tempFLP.pointK = CopyArray(tempPointArray)
            ReDim Preserve Me.intFUarray(FUlength)
            Me.intFUarray(FUlength) = tempFLP
            FUlength = FUlength + 1
            Me.FUlength = FUlength
        End Set
    End Property
    ''' <summary>
    ''' Same append pattern, but no public count is updated. The length is the UBound of the
    ''' returned copy plus one.
    ''' </summary>
    Public Property KK1array As Object
        Get
            KK1array = CopyArray(intKK1array)
        End Get
        Set(ByVal value As Object)
            Static KK1length As Object
            Dim tempFLP As ClGearPoint = New ClGearPoint
            Dim tempPointArray(1) As Double
            tempPointArray(0) = value.x : tempPointArray(1) = value.y
            tempFLP.pointK = CopyArray(tempPointArray)
            ReDim Preserve Me.intKK1array(KK1length)
            Me.intKK1array(KK1length) = tempFLP
            KK1length = KK1length + 1
        End Set
    End Property
    ''' <summary>
    ''' Same as KK1array for the second tip-edge list: it appends on assignment and publishes no
    ''' count.
    ''' </summary>
    Public Property KK2array As Object
        Get
            KK2array = CopyArray(intKK2array)
        End Get
        Set(ByVal value As Object)
            Static KK2length As Object
            Dim tempFLP As ClGearPoint = New ClGearPoint
            Dim tempPointArray(1) As Double
            tempPointArray(0) = value.x : tempPointArray(1) = value.y
            tempFLP.pointK = CopyArray(tempPointArray)
            ReDim Preserve Me.intKK2array(KK2length)
            Me.intKK2array(KK2length) = tempFLP
            KK2length = KK2length + 1
        End Set
    End Property

End Class
