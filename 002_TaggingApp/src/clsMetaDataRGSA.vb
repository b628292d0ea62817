''' <summary>
''' Works out per-channel gains, in dB, for a multichannel track from each channel's measured peak
''' and RMS, and writes them into the Gain of the ChannelVolume items in Channels. Callers fill
''' Channels, set UseIndividualChannelTargets, then call CalculateGainTargets. That call either
''' falls through to plain peak normalisation, or matches the other channels' RMS to a front-pair
''' target chosen by channel count and then calls CheckPeaksAndCorrectIfRequired to pull every
''' active channel down if any would go above 0 dB. Throughout, a channel counts as active only when
''' its RMS is below zero. ChannelVolume is the plain record holding name, peak, RMS and the
''' computed gain.
''' </summary>
Public Class clsChannelVolumes


    ''' <summary>
    ''' Headroom from the loudest active peak to the normalisation target; it is set only by
    ''' CalculateNormaliseTargets and kept between calls.
    ''' </summary>
    Private _MaxGainAllowed As Decimal
    ''' <summary>
    ''' Callers share this list through Channels, so gains written here land in the caller's
    ''' ChannelVolume objects. The cases below read index 0 and 1 as the front pair, 2 as centre and
    ''' 3 as LFE where the layout has them.
    ''' </summary>
    Private _Channels As List(Of ChannelVolume) = New List(Of ChannelVolume)
    ''' <summary>
    ''' When True, left and right fronts each get their own RMS target from their own peak; when
    ''' False, both share one target taken from the louder of the pair.
    ''' </summary>
    Private _UseIndividualChannelTargets As Boolean = False
    ''' <summary>
    ''' The setter swaps the whole list; no gains are recalculated until CalculateGainTargets is
    ''' called again.
    ''' </summary>
    Public Property Channels() As List(Of ChannelVolume)
        Get
            Return _Channels
        End Get
        Set(ByVal Value As List(Of ChannelVolume))
            _Channels = Value
        End Set
    End Property
    ''' <summary>
    ''' Write-only, so the mode cannot be read back; set it before CalculateGainTargets, since the
    ''' value in force at that call decides every branch.
    ''' </summary>
    Public WriteOnly Property UseIndividualChannelTargets() As Boolean
        Set(ByVal Value As Boolean)
            _UseIndividualChannelTargets = Value
        End Set
    End Property

    ''' <summary>
    ''' Gives every channel in the list, active or not, the same gain that lifts the highest active
    ''' peak to pNormTarget. Example: target -1 with active peaks -3 and -5 gives max peak -3, so
    ''' every channel gets gain 2. With no active channels GetMaxPeak yields 0, so the gain equals
    ''' the target. No peak check follows on this path.
    ''' </summary>
    Private Sub CalculateNormaliseTargets(ByVal pNormTarget As Decimal)
        _MaxGainAllowed = pNormTarget - GetMaxPeak()
        For c = 0 To _Channels.Count - 1
            _Channels(c).Gain = _MaxGainAllowed
        Next
    End Sub

    ''' <summary>
    ''' pFrontGain is the peak target for the front pair, and 0 there means keep the front RMS as
    ''' measured. The other three are offsets added to the front RMS target for centre, LFE and side
    ''' channels.
    ''' </summary>
    Public Sub CalculateGainTargets(ByVal pFrontGain As Decimal, ByVal pCentreGain As Decimal, ByVal pLFEGain As Decimal, ByVal pSideGain As Decimal)
        ' Centre, LFE and side all equal to 1 selects plain normalisation: pFrontGain becomes the
        ' peak target and the peak check at the end is skipped.
        If pCentreGain = 1 And pLFEGain = 1 And pSideGain = 1 Then
            ' Drop down to volume normalisation processing...
            CalculateNormaliseTargets(pFrontGain)
            Return
        End If
        ' lFrontRMSTarget is the shared front target, the left/right pair is used only in
        ' individual mode, and lGain is scratch headroom.
        Dim lFrontRMSTarget, lFrontLeftRMSTarget, lFrontRightRMSTarget, lGain As Double
        ' A front value of 0 leaves the fronts at their measured RMS, so they end with a gain of 0
        ' give or take the 0.1 rounding.
        If pFrontGain = 0 Then
            If _UseIndividualChannelTargets = True Then
                lFrontLeftRMSTarget = Math.Round(_Channels(0).RMS, 1)
                lFrontRightRMSTarget = Math.Round(_Channels(1).RMS, 1)
            Else
                ' Shared mode takes the louder front RMS, so the quieter front is raised to match
                ' it.
                lFrontRMSTarget = Math.Round(Math.Max(_Channels(0).RMS, _Channels(1).RMS), 1)
            End If
        Else
            If _UseIndividualChannelTargets = True Then
                ' Headroom for each front is measured from its own peak. Example: pFrontGain -1,
                ' left peak -4 and left RMS -20 give lGain 3 and a left target of -17.
                lGain = pFrontGain - _Channels(0).Peak
                lFrontLeftRMSTarget = Math.Round(_Channels(0).RMS + lGain, 1)
                lGain = pFrontGain - _Channels(1).Peak
                lFrontRightRMSTarget = Math.Round(_Channels(1).RMS + lGain, 1)
            Else
                ' Headroom comes from the louder front peak and is added to the louder front RMS.
                ' Example: peaks -4 and -3, RMS -20 and -18, pFrontGain -1 give lGain 2 and a
                ' target of -16. The front gains then become 4 and 2, and the left peak lands on
                ' exactly 0.
                lGain = pFrontGain - Math.Max(_Channels(0).Peak, _Channels(1).Peak)
                ' Math.Round to one decimal uses midpoint-to-even by default, so -16.25 becomes
                ' -16.2.
                lFrontRMSTarget = Math.Round(Math.Max(_Channels(0).RMS, _Channels(1).RMS) + lGain, 1)
            End If
        End If
        If _UseIndividualChannelTargets = True Then
            ' In individual mode the shared target becomes the mean of the two front targets. The
            ' 7.1 and larger cases use it for channels from index 6 on. Example: -17 and -16 give
            ' -16.5.
            lFrontRMSTarget = (lFrontLeftRMSTarget + lFrontRightRMSTarget) * 0.5
        End If
        ' Each case sets gain = target minus measured RMS, plus an offset for non-front channels.
        ' Channel counts not listed fall to Case Else and assign nothing, leaving any earlier Gain
        ' values in place before the peak check.
        Select Case _Channels.Count
            ' Three channels: index 2 is the centre, and its gain is set only for a nonzero centre
            ' offset and an active centre; otherwise its old Gain stays.
            Case 3 'stereo+centre
                If _UseIndividualChannelTargets Then
                    _Channels(0).Gain = lFrontLeftRMSTarget - _Channels(0).RMS
                    _Channels(1).Gain = lFrontRightRMSTarget - _Channels(1).RMS
                    If pCentreGain <> 0 Then
                        If _Channels(2).RMS < 0 Then
                            ' Individual mode aims the centre at the mean of the front targets
                            ' plus the offset. Example: front targets -17 and -16, centre RMS -22
                            ' and offset -3 give -16.5 + 22 - 3 = 2.5.
                            _Channels(2).Gain = ((lFrontLeftRMSTarget + lFrontRightRMSTarget) * 0.5) - _Channels(2).RMS + pCentreGain
                        End If
                    End If
                Else
                    _Channels(0).Gain = lFrontRMSTarget - _Channels(0).RMS
                    _Channels(1).Gain = lFrontRMSTarget - _Channels(1).RMS
                    If pCentreGain <> 0 Then
                        If _Channels(2).RMS < 0 Then
                            _Channels(2).Gain = lFrontRMSTarget - _Channels(2).RMS + pCentreGain
                        End If
                    End If
                End If
            ' Four channels: indexes 2 and 3 form a side pair, each following its own front in
            ' individual mode. Side gains are written only for a negative pSideGain, with no RMS
            ' test on the pair.
            Case 4 'quad
                If _UseIndividualChannelTargets Then
                    _Channels(0).Gain = lFrontLeftRMSTarget - _Channels(0).RMS
                    _Channels(1).Gain = lFrontRightRMSTarget - _Channels(1).RMS
                    If pSideGain < 0 Then
                        _Channels(2).Gain = lFrontLeftRMSTarget - _Channels(2).RMS + pSideGain
                        _Channels(3).Gain = lFrontRightRMSTarget - _Channels(3).RMS + pSideGain
                    End If
                Else
                    _Channels(0).Gain = lFrontRMSTarget - _Channels(0).RMS
                    _Channels(1).Gain = lFrontRMSTarget - _Channels(1).RMS
                    If pSideGain < 0 Then
                        _Channels(2).Gain = lFrontRMSTarget - _Channels(2).RMS + pSideGain
                        _Channels(3).Gain = lFrontRMSTarget - _Channels(3).RMS + pSideGain
                    End If
                End If
            ' Five channels: centre at index 2 and sides at 3 and 4, using the same rules as
            ' above.
            Case 5 '5.0
                If _UseIndividualChannelTargets Then
                    _Channels(0).Gain = lFrontLeftRMSTarget - _Channels(0).RMS
                    _Channels(1).Gain = lFrontRightRMSTarget - _Channels(1).RMS
                    If pCentreGain <> 0 Then
                        If _Channels(2).RMS < 0 Then
                            _Channels(2).Gain = ((lFrontLeftRMSTarget + lFrontRightRMSTarget) * 0.5) - _Channels(2).RMS + pCentreGain
                        End If
                    End If
                    If pSideGain < 0 Then
                        _Channels(3).Gain = lFrontLeftRMSTarget - _Channels(3).RMS + pSideGain
                        _Channels(4).Gain = lFrontRightRMSTarget - _Channels(4).RMS + pSideGain
                    End If
                Else
                    _Channels(0).Gain = lFrontRMSTarget - _Channels(0).RMS
                    _Channels(1).Gain = lFrontRMSTarget - _Channels(1).RMS
                    If pCentreGain <> 0 Then
                        If _Channels(2).RMS < 0 Then
                            _Channels(2).Gain = lFrontRMSTarget - _Channels(2).RMS + pCentreGain
                        End If
                    End If
                    If pSideGain < 0 Then
                        _Channels(3).Gain = lFrontRMSTarget - _Channels(3).RMS + pSideGain
                        _Channels(4).Gain = lFrontRMSTarget - _Channels(4).RMS + pSideGain
                    End If
                End If
            ' Six channels: the LFE at index 3 is aimed like the centre, with pLFEGain as its
            ' offset, and the sides move to 4 and 5.
            Case 6 '5.1
                If _UseIndividualChannelTargets Then
                    _Channels(0).Gain = lFrontLeftRMSTarget - _Channels(0).RMS
                    _Channels(1).Gain = lFrontRightRMSTarget - _Channels(1).RMS
                    If pCentreGain <> 0 Then
                        If _Channels(2).RMS < 0 Then
                            _Channels(2).Gain = ((lFrontLeftRMSTarget + lFrontRightRMSTarget) * 0.5) - _Channels(2).RMS + pCentreGain
                        End If
                    End If
                    ' In this individual branch the LFE is set for any nonzero pLFEGain; the
                    ' shared branch below and the larger layouts set it only for a negative one.
                    If pLFEGain <> 0 Then
                        If _Channels(3).RMS < 0 Then
                            _Channels(3).Gain = ((lFrontLeftRMSTarget + lFrontRightRMSTarget) * 0.5) - _Channels(3).RMS + pLFEGain
                        End If
                    End If
                    If pSideGain < 0 Then
                        _Channels(4).Gain = lFrontLeftRMSTarget - _Channels(4).RMS + pSideGain
                        _Channels(5).Gain = lFrontRightRMSTarget - _Channels(5).RMS + pSideGain
                    End If
                Else
                    _Channels(0).Gain = lFrontRMSTarget - _Channels(0).RMS
                    _Channels(1).Gain = lFrontRMSTarget - _Channels(1).RMS
                    If pCentreGain <> 0 Then
                        If _Channels(2).RMS < 0 Then
                            _Channels(2).Gain = lFrontRMSTarget - _Channels(2).RMS + pCentreGain
                        End If
                    End If
                    If pLFEGain < 0 Then
                        If _Channels(3).RMS < 0 Then
                            _Channels(3).Gain = lFrontRMSTarget - _Channels(3).RMS + pLFEGain
                        End If
                    End If
                    If pSideGain < 0 Then
                        _Channels(4).Gain = lFrontRMSTarget - _Channels(4).RMS + pSideGain
                        _Channels(5).Gain = lFrontRMSTarget - _Channels(5).RMS + pSideGain
                    End If
                End If
            ' Eight channels: sides 4 and 5 follow the left and right fronts in individual mode,
            ' while 6 and 7 use the shared target in both modes.
            Case 8 '7.1
                If _UseIndividualChannelTargets Then
                    _Channels(0).Gain = lFrontLeftRMSTarget - _Channels(0).RMS
                    _Channels(1).Gain = lFrontRightRMSTarget - _Channels(1).RMS
                    If pCentreGain <> 0 Then
                        If _Channels(2).RMS < 0 Then
                            _Channels(2).Gain = ((lFrontLeftRMSTarget + lFrontRightRMSTarget) * 0.5) - _Channels(2).RMS + pCentreGain
                        End If
                    End If
                    If pLFEGain < 0 Then
                        If _Channels(3).RMS < 0 Then
                            _Channels(3).Gain = ((lFrontLeftRMSTarget + lFrontRightRMSTarget) * 0.5) - _Channels(3).RMS + pLFEGain
                        End If
                    End If
                    If pSideGain < 0 Then
                        _Channels(4).Gain = lFrontLeftRMSTarget - _Channels(4).RMS + pSideGain
                        _Channels(5).Gain = lFrontRightRMSTarget - _Channels(5).RMS + pSideGain
                        ' Here lFrontRMSTarget holds the mean of the two front targets computed
                        ' above.
                        _Channels(6).Gain = lFrontRMSTarget - _Channels(6).RMS + pSideGain
                        _Channels(7).Gain = lFrontRMSTarget - _Channels(7).RMS + pSideGain
                    End If
                Else
                    _Channels(0).Gain = lFrontRMSTarget - _Channels(0).RMS
                    _Channels(1).Gain = lFrontRMSTarget - _Channels(1).RMS
                    If pCentreGain <> 0 Then
                        If _Channels(2).RMS < 0 Then
                            _Channels(2).Gain = lFrontRMSTarget - _Channels(2).RMS + pCentreGain
                        End If
                    End If
                    If pLFEGain < 0 Then
                        If _Channels(3).RMS < 0 Then
                            _Channels(3).Gain = lFrontRMSTarget - _Channels(3).RMS + pLFEGain
                        End If
                    End If
                    If pSideGain < 0 Then
                        _Channels(4).Gain = lFrontRMSTarget - _Channels(4).RMS + pSideGain
                        _Channels(5).Gain = lFrontRMSTarget - _Channels(5).RMS + pSideGain
                        _Channels(6).Gain = lFrontRMSTarget - _Channels(6).RMS + pSideGain
                        _Channels(7).Gain = lFrontRMSTarget - _Channels(7).RMS + pSideGain
                    End If
                End If
            ' Ten channels repeat the eight-channel pattern, with every channel from index 6 on
            ' taking the shared target plus pSideGain.
            Case 10
                If _UseIndividualChannelTargets Then
                    _Channels(0).Gain = lFrontLeftRMSTarget - _Channels(0).RMS
                    _Channels(1).Gain = lFrontRightRMSTarget - _Channels(1).RMS
                    If pCentreGain <> 0 Then
                        If _Channels(2).RMS < 0 Then
                            _Channels(2).Gain = ((lFrontLeftRMSTarget + lFrontRightRMSTarget) * 0.5) - _Channels(2).RMS + pCentreGain
                        End If
                    End If
                    If pLFEGain < 0 Then
                        If _Channels(3).RMS < 0 Then
                            _Channels(3).Gain = ((lFrontLeftRMSTarget + lFrontRightRMSTarget) * 0.5) - _Channels(3).RMS + pLFEGain
                        End If
                    End If
                    If pSideGain < 0 Then
                        _Channels(4).Gain = lFrontLeftRMSTarget - _Channels(4).RMS + pSideGain
                        _Channels(5).Gain = lFrontRightRMSTarget - _Channels(5).RMS + pSideGain
                        _Channels(6).Gain = lFrontRMSTarget - _Channels(6).RMS + pSideGain
                        _Channels(7).Gain = lFrontRMSTarget - _Channels(7).RMS + pSideGain
                        _Channels(8).Gain = lFrontRMSTarget - _Channels(8).RMS + pSideGain
                        _Channels(9).Gain = lFrontRMSTarget - _Channels(9).RMS + pSideGain
                    End If
                Else
                    _Channels(0).Gain = lFrontRMSTarget - _Channels(0).RMS
                    _Channels(1).Gain = lFrontRMSTarget - _Channels(1).RMS
                    If pCentreGain <> 0 Then
                        If _Channels(2).RMS < 0 Then
                            _Channels(2).Gain = lFrontRMSTarget - _Channels(2).RMS + pCentreGain
                        End If
                    End If
                    If pLFEGain < 0 Then
                        If _Channels(3).RMS < 0 Then
                            _Channels(3).Gain = lFrontRMSTarget - _Channels(3).RMS + pLFEGain
                        End If
                    End If
                    If pSideGain < 0 Then
                        _Channels(4).Gain = lFrontRMSTarget - _Channels(4).RMS + pSideGain
                        _Channels(5).Gain = lFrontRMSTarget - _Channels(5).RMS + pSideGain
                        _Channels(6).Gain = lFrontRMSTarget - _Channels(6).RMS + pSideGain
                        _Channels(7).Gain = lFrontRMSTarget - _Channels(7).RMS + pSideGain
                        _Channels(8).Gain = lFrontRMSTarget - _Channels(8).RMS + pSideGain
                        _Channels(9).Gain = lFrontRMSTarget - _Channels(9).RMS + pSideGain
                    End If
                End If
            ' Twelve channels follow the same pattern, extended to index 11.
            Case 12
                If _UseIndividualChannelTargets Then
                    _Channels(0).Gain = lFrontLeftRMSTarget - _Channels(0).RMS
                    _Channels(1).Gain = lFrontRightRMSTarget - _Channels(1).RMS
                    If pCentreGain <> 0 Then
                        If _Channels(2).RMS < 0 Then
                            _Channels(2).Gain = ((lFrontLeftRMSTarget + lFrontRightRMSTarget) * 0.5) - _Channels(2).RMS + pCentreGain
                        End If
                    End If
                    If pLFEGain < 0 Then
                        If _Channels(3).RMS < 0 Then
                            _Channels(3).Gain = ((lFrontLeftRMSTarget + lFrontRightRMSTarget) * 0.5) - _Channels(3).RMS + pLFEGain
                        End If
                    End If
                    If pSideGain < 0 Then
                        _Channels(4).Gain = lFrontLeftRMSTarget - _Channels(4).RMS + pSideGain
                        _Channels(5).Gain = lFrontRightRMSTarget - _Channels(5).RMS + pSideGain
                        _Channels(6).Gain = lFrontRMSTarget - _Channels(6).RMS + pSideGain
                        _Channels(7).Gain = lFrontRMSTarget - _Channels(7).RMS + pSideGain
                        _Channels(8).Gain = lFrontRMSTarget - _Channels(8).RMS + pSideGain
                        _Channels(9).Gain = lFrontRMSTarget - _Channels(9).RMS + pSideGain
                        _Channels(10).Gain = lFrontRMSTarget - _Channels(10).RMS + pSideGain
                        _Channels(11).Gain = lFrontRMSTarget - _Channels(11).RMS + pSideGain
                    End If
                Else
                    _Channels(0).Gain = lFrontRMSTarget - _Channels(0).RMS
                    _Channels(1).Gain = lFrontRMSTarget - _Channels(1).RMS
                    If pCentreGain <> 0 Then
                        If _Channels(2).RMS < 0 Then
                            _Channels(2).Gain = lFrontRMSTarget - _Channels(2).RMS + pCentreGain
                        End If
                    End If
                    If pLFEGain < 0 Then
                        If _Channels(3).RMS < 0 Then
                            _Channels(3).Gain = lFrontRMSTarget - _Channels(3).RMS + pLFEGain
                        End If
                    End If
                    If pSideGain < 0 Then
                        _Channels(4).Gain = lFrontRMSTarget - _Channels(4).RMS + pSideGain
                        _Channels(5).Gain = lFrontRMSTarget - _Channels(5).RMS + pSideGain
                        _Channels(6).Gain = lFrontRMSTarget - _Channels(6).RMS + pSideGain
                        _Channels(7).Gain = lFrontRMSTarget - _Channels(7).RMS + pSideGain
                        _Channels(8).Gain = lFrontRMSTarget - _Channels(8).RMS + pSideGain
                        _Channels(9).Gain = lFrontRMSTarget - _Channels(9).RMS + pSideGain
                        _Channels(10).Gain = lFrontRMSTarget - _Channels(10).RMS + pSideGain
                        _Channels(11).Gain = lFrontRMSTarget - _Channels(11).RMS + pSideGain
                    End If
                End If
            ' Sixteen channels follow the same pattern, extended to index 15.
            Case 16
                If _UseIndividualChannelTargets Then
                    _Channels(0).Gain = lFrontLeftRMSTarget - _Channels(0).RMS
                    _Channels(1).Gain = lFrontRightRMSTarget - _Channels(1).RMS
                    If pCentreGain <> 0 Then
                        If _Channels(2).RMS < 0 Then
                            _Channels(2).Gain = ((lFrontLeftRMSTarget + lFrontRightRMSTarget) * 0.5) - _Channels(2).RMS + pCentreGain
                        End If
                    End If
                    If pLFEGain < 0 Then
                        If _Channels(3).RMS < 0 Then
                            _Channels(3).Gain = ((lFrontLeftRMSTarget + lFrontRightRMSTarget) * 0.5) - _Channels(3).RMS + pLFEGain
                        End If
                    End If
                    If pSideGain < 0 Then
                        _Channels(4).Gain = lFrontLeftRMSTarget - _Channels(4).RMS + pSideGain
                        _Channels(5).Gain = lFrontRightRMSTarget - _Channels(5).RMS + pSideGain
                        _Channels(6).Gain = lFrontRMSTarget - _Channels(6).RMS + pSideGain
                        _Channels(7).Gain = lFrontRMSTarget - _Channels(7).RMS + pSideGain
                        _Channels(8).Gain = lFrontRMSTarget - _Channels(8).RMS + pSideGain
                        _Channels(9).Gain = lFrontRMSTarget - _Channels(9).RMS + pSideGain
                        _Channels(10).Gain = lFrontRMSTarget - _Channels(10).RMS + pSideGain
                        _Channels(11).Gain = lFrontRMSTarget - _Channels(11).RMS + pSideGain
                        _Channels(12).Gain = lFrontRMSTarget - _Channels(12).RMS + pSideGain
                        _Channels(13).Gain = lFrontRMSTarget - _Channels(13).RMS + pSideGain
                        _Channels(14).Gain = lFrontRMSTarget - _Channels(14).RMS + pSideGain
                        _Channels(15).Gain = lFrontRMSTarget - _Channels(15).RMS + pSideGain
                    End If
                Else
                    _Channels(0).Gain = lFrontRMSTarget - _Channels(0).RMS
                    _Channels(1).Gain = lFrontRMSTarget - _Channels(1).RMS
                    If pCentreGain <> 0 Then
                        If _Channels(2).RMS < 0 Then
                            _Channels(2).Gain = lFrontRMSTarget - _Channels(2).RMS + pCentreGain
                        End If
                    End If
                    If pLFEGain < 0 Then
                        If _Channels(3).RMS < 0 Then
                            _Channels(3).Gain = lFrontRMSTarget - _Channels(3).RMS + pLFEGain
                        End If
                    End If
                    If pSideGain < 0 Then
                        _Channels(4).Gain = lFrontRMSTarget - _Channels(4).RMS + pSideGain
                        _Channels(5).Gain = lFrontRMSTarget - _Channels(5).RMS + pSideGain
                        _Channels(6).Gain = lFrontRMSTarget - _Channels(6).RMS + pSideGain
                        _Channels(7).Gain = lFrontRMSTarget - _Channels(7).RMS + pSideGain
                        _Channels(8).Gain = lFrontRMSTarget - _Channels(8).RMS + pSideGain
                        _Channels(9).Gain = lFrontRMSTarget - _Channels(9).RMS + pSideGain
                        _Channels(10).Gain = lFrontRMSTarget - _Channels(10).RMS + pSideGain
                        _Channels(11).Gain = lFrontRMSTarget - _Channels(11).RMS + pSideGain
                        _Channels(12).Gain = lFrontRMSTarget - _Channels(12).RMS + pSideGain
                        _Channels(13).Gain = lFrontRMSTarget - _Channels(13).RMS + pSideGain
                        _Channels(14).Gain = lFrontRMSTarget - _Channels(14).RMS + pSideGain
                        _Channels(15).Gain = lFrontRMSTarget - _Channels(15).RMS + pSideGain
                    End If
                End If

            ' Other counts, such as 1, 2, 7 or 9, get no new gains here.
            Case Else

        End Select
        ' Runs for every layout that reaches this point, Case Else included, so gains left from an
        ' earlier call can still be lowered; the Boolean result is not used here.
        CheckPeaksAndCorrectIfRequired()
    End Sub

    ''' <summary>
    ''' Finds how far the loudest active channel's peak plus gain rises above 0, then lowers every
    ''' active channel by that amount plus 0.1, so their relative balance stays the same. Returns
    ''' True if nothing exceeded 0 and False if a cut was applied. Example: peak+gain values of 0.5
    ''' and 1.2 give a cut of 1.3, so the loudest lands at -0.1.
    ''' </summary>
    Public Function CheckPeaksAndCorrectIfRequired() As Boolean
        Dim lRangeAdjust As Double = 0

        For Each lChannelVolume In _Channels
            If lChannelVolume.RMS < 0 Then
                ' A sum of exactly 0 is left alone; only a value strictly above 0 triggers the
                ' cut.
                If lChannelVolume.Peak + lChannelVolume.Gain > 0 Then
                    lRangeAdjust = Math.Max(lRangeAdjust, lChannelVolume.Peak + lChannelVolume.Gain + 0.1) ' Add extra so when applied we come in just slightly uder the 0.0dB mark.
                End If
            End If
        Next

        ' One common cut for all active channels keeps the level differences set by
        ' CalculateGainTargets; inactive channels keep their gains.
        If lRangeAdjust > 0 Then
            For Each lChannelVolume In _Channels
                If lChannelVolume.RMS < 0 Then
                    lChannelVolume.Gain = lChannelVolume.Gain - lRangeAdjust
                End If
            Next
            ' After this cut every active peak plus gain sits at or below -0.1, so a second call
            ' returns True without changes.
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns the highest peak among active channels, skipping channels whose RMS is not below 0.
    ''' </summary>
    Private Function GetMaxPeak() As Decimal
        Dim lList As New List(Of Decimal)

        For Each lChannelVolume In _Channels
            If lChannelVolume.RMS < 0 Then
                lList.Add(lChannelVolume.Peak)
            End If
        Next
        Try
            Return CDbl(GetMaxValue(lList))
        Catch ex As Exception
            ' An empty list already comes back as 0 from GetMaxValue; this catch gives the same 0
            ' for anything else thrown.
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Copies pList unchanged and returns its largest value. LINQ Max throws on an empty sequence,
    ''' and the catch turns that into 0. So peaks of -6 and -3 give -3, but no peaks at all give 0,
    ''' and normalisation then treats the headroom as the full target.
    ''' </summary>
    Private Function GetMaxValue(ByVal pList As List(Of Decimal)) As Decimal
        Dim lList As New List(Of Decimal)
        Try
            For Each lDecimalValue In pList
                ' Peaks are in dB, so a peak of 0 is full scale and counts like any other.
                ' Silent channels (read as 0) are already left out by GetMaxPeak's RMS test.
                lList.Add(lDecimalValue)
            Next
            Return lList.Max
        Catch ex As Exception
            Return 0
        End Try
    End Function
End Class

''' <summary>
''' Holds one channel's measurements and result. Peak and RMS are inputs read by clsChannelVolumes,
''' and Gain is its output. An RMS below 0 marks the channel active for every calculation there.
''' </summary>
Public Class ChannelVolume
    Private mChannelName As String = ""
    Property ChannelName As String
        Get
            Return mChannelName
        End Get
        Set(value As String)
            mChannelName = value
        End Set
    End Property
    ''' <summary>
    ''' Peak level; if peak plus Gain comes out above 0, the shared cut is triggered.
    ''' </summary>
    Private mPeak As Double = 0
    Property Peak As Double
        Get
            Return mPeak
        End Get
        Set(value As Double)
            mPeak = value
        End Set
    End Property
    ''' <summary>
    ''' The default of 0 leaves a new channel inactive until a negative RMS is set.
    ''' </summary>
    Private mRMS As Double = 0
    Property RMS As Double
        Get
            Return mRMS
        End Get
        Set(value As Double)
            mRMS = value
        End Set
    End Property
    ''' <summary>
    ''' Not reset between calculations. A branch that skips this channel keeps whatever Gain it had,
    ''' and if the channel is active the peak check may still lower it.
    ''' </summary>
    Private mGain As Double = 0
    Property Gain As Double
        Get
            Return mGain
        End Get
        Set(value As Double)
            mGain = value
        End Set
    End Property
End Class
