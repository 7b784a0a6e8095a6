Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Fills indexes 1 to 255 only and allocates nothing, so all three arrays must already exist
    ''' with an upper bound of at least 255. Otherwise the first assignment throws. Index 0 is never
    ''' written and keeps the Integer default of 0, so it reads as black. Calling this again
    ''' rewrites the same values.
    ''' </summary>
    Private Sub RGBdxfSet()

        'Set red, green and blue for the color index
        Rdxf(1) = 255 : Gdxf(1) = 0 : Bdxf(1) = 0
        ' Indexes 1 to 9 are single fixed colours with no tint pairs; the block-of-ten pattern
        ' only starts at 10.
        Rdxf(2) = 255 : Gdxf(2) = 255 : Bdxf(2) = 0
        ' Indexes 1 to 6 run red, yellow, green, cyan, blue, magenta in the same order as the
        ' block starts. So index n from 1 to 6 reappears at 10 + 40 × (n − 1); for green, n = 3
        ' gives 90, which holds (0,255,0) again.
        Rdxf(3) = 0 : Gdxf(3) = 255 : Bdxf(3) = 0
        ' The pure colours at 1 to 6 alternate between one channel at 255 and two channels at 255,
        ' and cyan here is a two-channel colour like yellow at 2 and magenta at 6.
        Rdxf(4) = 0 : Gdxf(4) = 255 : Bdxf(4) = 255
        Rdxf(5) = 0 : Gdxf(5) = 0 : Bdxf(5) = 255
        Rdxf(6) = 255 : Gdxf(6) = 0 : Bdxf(6) = 255
        ' Black here has the same value as an allocated element that was never set, so index 7 and
        ' index 0 read alike.
        Rdxf(7) = 0 : Gdxf(7) = 0 : Bdxf(7) = 0
        ' Indexes 8 and 9 are greys at 128 and 192. No block entry has three equal channels, and
        ' the 250 to 255 ramp skips both values, so an exact grey match finds each of them only
        ' once.
        Rdxf(8) = 128 : Gdxf(8) = 128 : Bdxf(8) = 128
        ' 192 is one above the 191 that blocks such as 40 and 60 use as a three-quarter channel,
        ' so matching by exact value treats the two as different colours.
        Rdxf(9) = 192 : Gdxf(9) = 192 : Bdxf(9) = 192

        ' Index 10 repeats the pure red of index 1, so a search by colour finds two indexes. The
        ' same happens at 50, 90, 130, 170 and 210, which repeat indexes 2 to 6. From here to 249
        ' each block of ten is one hue. Even indexes hold the full colour, with the top channel at
        ' 255, 204, 152, 127 and then 76. Each odd index is the paler tint of the even one before
        ' it: every channel moves halfway up to the top channel, rounded down. For example, 22 =
        ' (204,51,0) gives 23 = (204,127,102), since 51 + 153/2 = 127 and 0 + 204/2 = 102.
        Rdxf(10) = 255 : Gdxf(10) = 0 : Bdxf(10) = 0
        ' The tint row reuses the block's top channel unchanged. Here red stays 255 while both
        ' zero channels rise to 127, half of 255 rounded down.
        Rdxf(11) = 255 : Gdxf(11) = 127 : Bdxf(11) = 127
        Rdxf(12) = 204 : Gdxf(12) = 0 : Bdxf(12) = 0
        Rdxf(13) = 204 : Gdxf(13) = 102 : Bdxf(13) = 102
        Rdxf(14) = 152 : Gdxf(14) = 0 : Bdxf(14) = 0
        Rdxf(15) = 152 : Gdxf(15) = 76 : Bdxf(15) = 76
        Rdxf(16) = 127 : Gdxf(16) = 0 : Bdxf(16) = 0
        Rdxf(17) = 127 : Gdxf(17) = 63 : Bdxf(17) = 63
        Rdxf(18) = 76 : Gdxf(18) = 0 : Bdxf(18) = 0
        Rdxf(19) = 76 : Gdxf(19) = 38 : Bdxf(19) = 38

        ' Successive blocks turn the hue a step at a time. Red at 10 reaches yellow at 50, green
        ' at 90, cyan at 130, blue at 170 and magenta at 210, then heads back toward red by 240.
        Rdxf(20) = 255 : Gdxf(20) = 63 : Bdxf(20) = 0
        ' Within a block the second channel is the top channel times a quarter step, rounded down.
        ' Here the step is one quarter, so 255 gives 63; the tint then adds half of 255 − 63 = 192
        ' to give 159, and blue gets half of 255, which is 127.
        Rdxf(21) = 255 : Gdxf(21) = 159 : Bdxf(21) = 127
        ' The same quarter at the 204 level is exactly 51. At 127 (index 26) it is 31.75, rounded
        ' down to 31, and at 76 (index 28) it is 19.
        Rdxf(22) = 204 : Gdxf(22) = 51 : Bdxf(22) = 0
        Rdxf(23) = 204 : Gdxf(23) = 127 : Bdxf(23) = 102
        Rdxf(24) = 152 : Gdxf(24) = 38 : Bdxf(24) = 0
        Rdxf(25) = 152 : Gdxf(25) = 95 : Bdxf(25) = 76
        Rdxf(26) = 127 : Gdxf(26) = 31 : Bdxf(26) = 0
        Rdxf(27) = 127 : Gdxf(27) = 79 : Bdxf(27) = 63
        Rdxf(28) = 76 : Gdxf(28) = 19 : Bdxf(28) = 0
        Rdxf(29) = 76 : Gdxf(29) = 47 : Bdxf(29) = 38

        ' Block 30 takes half the top channel, rounded down: 255 gives 127, 204 gives 102, 152
        ' gives 76, 127 gives 63 and 76 gives 38.
        Rdxf(30) = 255 : Gdxf(30) = 127 : Bdxf(30) = 0
        Rdxf(31) = 255 : Gdxf(31) = 191 : Bdxf(31) = 127
        Rdxf(32) = 204 : Gdxf(32) = 102 : Bdxf(32) = 0
        Rdxf(33) = 204 : Gdxf(33) = 153 : Bdxf(33) = 102
        Rdxf(34) = 152 : Gdxf(34) = 76 : Bdxf(34) = 0
        Rdxf(35) = 152 : Gdxf(35) = 114 : Bdxf(35) = 76
        Rdxf(36) = 127 : Gdxf(36) = 63 : Bdxf(36) = 0
        Rdxf(37) = 127 : Gdxf(37) = 95 : Bdxf(37) = 63
        Rdxf(38) = 76 : Gdxf(38) = 38 : Bdxf(38) = 0
        Rdxf(39) = 76 : Gdxf(39) = 57 : Bdxf(39) = 38

        ' Block 40 takes three quarters, rounded down: 255 gives 191, 204 gives 153, 152 gives
        ' 114, 127 gives 95 and 76 gives 57.
        Rdxf(40) = 255 : Gdxf(40) = 191 : Bdxf(40) = 0
        Rdxf(41) = 255 : Gdxf(41) = 223 : Bdxf(41) = 127
        Rdxf(42) = 204 : Gdxf(42) = 153 : Bdxf(42) = 0
        Rdxf(43) = 204 : Gdxf(43) = 178 : Bdxf(43) = 102
        Rdxf(44) = 152 : Gdxf(44) = 114 : Bdxf(44) = 0
        Rdxf(45) = 152 : Gdxf(45) = 133 : Bdxf(45) = 76
        Rdxf(46) = 127 : Gdxf(46) = 95 : Bdxf(46) = 0
        Rdxf(47) = 127 : Gdxf(47) = 111 : Bdxf(47) = 63
        Rdxf(48) = 76 : Gdxf(48) = 57 : Bdxf(48) = 0
        Rdxf(49) = 76 : Gdxf(49) = 66 : Bdxf(49) = 38

        ' By block 50 the second channel has reached the top, so red and green are equal on every
        ' row and only blue separates the tints, for example 53 = (204,204,102).
        Rdxf(50) = 255 : Gdxf(50) = 255 : Bdxf(50) = 0
        Rdxf(51) = 255 : Gdxf(51) = 255 : Bdxf(51) = 127
        Rdxf(52) = 204 : Gdxf(52) = 204 : Bdxf(52) = 0
        Rdxf(53) = 204 : Gdxf(53) = 204 : Bdxf(53) = 102
        Rdxf(54) = 152 : Gdxf(54) = 152 : Bdxf(54) = 0
        Rdxf(55) = 152 : Gdxf(55) = 152 : Bdxf(55) = 76
        Rdxf(56) = 127 : Gdxf(56) = 127 : Bdxf(56) = 0
        Rdxf(57) = 127 : Gdxf(57) = 127 : Bdxf(57) = 63
        Rdxf(58) = 76 : Gdxf(58) = 76 : Bdxf(58) = 0
        Rdxf(59) = 76 : Gdxf(59) = 76 : Bdxf(59) = 38

        ' From here green holds the top and red falls through three quarters, a half and a quarter
        ' over blocks 60, 70 and 80. So 60 mirrors 40 with red and green exchanged: 62 =
        ' (153,204,0) against 42 = (204,153,0).
        Rdxf(60) = 191 : Gdxf(60) = 255 : Bdxf(60) = 0
        Rdxf(61) = 223 : Gdxf(61) = 255 : Bdxf(61) = 127
        Rdxf(62) = 153 : Gdxf(62) = 204 : Bdxf(62) = 0
        Rdxf(63) = 178 : Gdxf(63) = 204 : Bdxf(63) = 102
        Rdxf(64) = 114 : Gdxf(64) = 152 : Bdxf(64) = 0
        Rdxf(65) = 133 : Gdxf(65) = 152 : Bdxf(65) = 76
        Rdxf(66) = 95 : Gdxf(66) = 127 : Bdxf(66) = 0
        Rdxf(67) = 111 : Gdxf(67) = 127 : Bdxf(67) = 63
        Rdxf(68) = 57 : Gdxf(68) = 76 : Bdxf(68) = 0
        Rdxf(69) = 66 : Gdxf(69) = 76 : Bdxf(69) = 38

        ' Block 70 mirrors block 30 the same way: 72 = (102,204,0) against 32 = (204,102,0).
        Rdxf(70) = 127 : Gdxf(70) = 255 : Bdxf(70) = 0
        Rdxf(71) = 191 : Gdxf(71) = 255 : Bdxf(71) = 127
        Rdxf(72) = 102 : Gdxf(72) = 204 : Bdxf(72) = 0
        Rdxf(73) = 153 : Gdxf(73) = 204 : Bdxf(73) = 102
        Rdxf(74) = 76 : Gdxf(74) = 152 : Bdxf(74) = 0
        Rdxf(75) = 114 : Gdxf(75) = 152 : Bdxf(75) = 76
        Rdxf(76) = 63 : Gdxf(76) = 127 : Bdxf(76) = 0
        Rdxf(77) = 95 : Gdxf(77) = 127 : Bdxf(77) = 63
        Rdxf(78) = 38 : Gdxf(78) = 76 : Bdxf(78) = 0
        Rdxf(79) = 57 : Gdxf(79) = 76 : Bdxf(79) = 38

        ' Block 80 mirrors block 20 down to its last tint: 89 = (47,76,38) against 29 =
        ' (76,47,38).
        Rdxf(80) = 63 : Gdxf(80) = 255 : Bdxf(80) = 0
        Rdxf(81) = 159 : Gdxf(81) = 255 : Bdxf(81) = 127
        Rdxf(82) = 51 : Gdxf(82) = 204 : Bdxf(82) = 0
        Rdxf(83) = 127 : Gdxf(83) = 204 : Bdxf(83) = 102
        Rdxf(84) = 38 : Gdxf(84) = 152 : Bdxf(84) = 0
        Rdxf(85) = 95 : Gdxf(85) = 152 : Bdxf(85) = 76
        Rdxf(86) = 31 : Gdxf(86) = 127 : Bdxf(86) = 0
        Rdxf(87) = 79 : Gdxf(87) = 127 : Bdxf(87) = 63
        Rdxf(88) = 19 : Gdxf(88) = 76 : Bdxf(88) = 0
        Rdxf(89) = 47 : Gdxf(89) = 76 : Bdxf(89) = 38

        ' Pure green repeats index 3, and its shade rows use the same five levels as red at 10.
        ' For example, 96 = (0,127,0) matches 16 = (127,0,0).
        Rdxf(90) = 0 : Gdxf(90) = 255 : Bdxf(90) = 0
        Rdxf(91) = 127 : Gdxf(91) = 255 : Bdxf(91) = 127
        Rdxf(92) = 0 : Gdxf(92) = 204 : Bdxf(92) = 0
        Rdxf(93) = 102 : Gdxf(93) = 204 : Bdxf(93) = 102
        Rdxf(94) = 0 : Gdxf(94) = 152 : Bdxf(94) = 0
        Rdxf(95) = 76 : Gdxf(95) = 152 : Bdxf(95) = 76
        Rdxf(96) = 0 : Gdxf(96) = 127 : Bdxf(96) = 0
        Rdxf(97) = 63 : Gdxf(97) = 127 : Bdxf(97) = 63
        Rdxf(98) = 0 : Gdxf(98) = 76 : Bdxf(98) = 0
        Rdxf(99) = 38 : Gdxf(99) = 76 : Bdxf(99) = 38

        ' From block 90 onward each block equals the block 80 indexes earlier with its channels
        ' rotated, so (r,g,b) becomes (b,r,g). Thus 100 = (0,255,63) comes from 20 = (255,63,0),
        ' and tint 101 = (127,255,159) comes from 21 = (255,159,127).
        Rdxf(100) = 0 : Gdxf(100) = 255 : Bdxf(100) = 63
        Rdxf(101) = 127 : Gdxf(101) = 255 : Bdxf(101) = 159
        Rdxf(102) = 0 : Gdxf(102) = 204 : Bdxf(102) = 51
        Rdxf(103) = 102 : Gdxf(103) = 204 : Bdxf(103) = 127
        Rdxf(104) = 0 : Gdxf(104) = 152 : Bdxf(104) = 38
        Rdxf(105) = 76 : Gdxf(105) = 152 : Bdxf(105) = 95
        Rdxf(106) = 0 : Gdxf(106) = 127 : Bdxf(106) = 31
        Rdxf(107) = 63 : Gdxf(107) = 127 : Bdxf(107) = 79
        Rdxf(108) = 0 : Gdxf(108) = 76 : Bdxf(108) = 19
        Rdxf(109) = 38 : Gdxf(109) = 76 : Bdxf(109) = 47

        ' Block 110 sets blue to half of green, giving 112 = (0,204,102). Its tint 113 =
        ' (102,204,153) lifts blue halfway from 102 to 204.
        Rdxf(110) = 0 : Gdxf(110) = 255 : Bdxf(110) = 127
        Rdxf(111) = 127 : Gdxf(111) = 255 : Bdxf(111) = 191
        Rdxf(112) = 0 : Gdxf(112) = 204 : Bdxf(112) = 102
        Rdxf(113) = 102 : Gdxf(113) = 204 : Bdxf(113) = 153
        Rdxf(114) = 0 : Gdxf(114) = 152 : Bdxf(114) = 76
        Rdxf(115) = 76 : Gdxf(115) = 152 : Bdxf(115) = 114
        Rdxf(116) = 0 : Gdxf(116) = 127 : Bdxf(116) = 63
        Rdxf(117) = 63 : Gdxf(117) = 127 : Bdxf(117) = 95
        Rdxf(118) = 0 : Gdxf(118) = 76 : Bdxf(118) = 38
        Rdxf(119) = 38 : Gdxf(119) = 76 : Bdxf(119) = 57

        ' Block 120 is the three-quarter step toward cyan, for example 122 = (0,204,153), where
        ' 153 is three quarters of 204.
        Rdxf(120) = 0 : Gdxf(120) = 255 : Bdxf(120) = 191
        Rdxf(121) = 127 : Gdxf(121) = 255 : Bdxf(121) = 223
        Rdxf(122) = 0 : Gdxf(122) = 204 : Bdxf(122) = 153
        Rdxf(123) = 102 : Gdxf(123) = 204 : Bdxf(123) = 178
        Rdxf(124) = 0 : Gdxf(124) = 152 : Bdxf(124) = 114
        Rdxf(125) = 76 : Gdxf(125) = 152 : Bdxf(125) = 133
        Rdxf(126) = 0 : Gdxf(126) = 127 : Bdxf(126) = 95
        Rdxf(127) = 63 : Gdxf(127) = 127 : Bdxf(127) = 111
        Rdxf(128) = 0 : Gdxf(128) = 76 : Bdxf(128) = 57
        Rdxf(129) = 38 : Gdxf(129) = 76 : Bdxf(129) = 66

        ' Cyan repeats index 4. As with yellow, the tint 131 = (127,255,255) lifts only the one
        ' zero channel, red.
        Rdxf(130) = 0 : Gdxf(130) = 255 : Bdxf(130) = 255
        Rdxf(131) = 127 : Gdxf(131) = 255 : Bdxf(131) = 255
        Rdxf(132) = 0 : Gdxf(132) = 204 : Bdxf(132) = 204
        Rdxf(133) = 102 : Gdxf(133) = 204 : Bdxf(133) = 204
        Rdxf(134) = 0 : Gdxf(134) = 152 : Bdxf(134) = 152
        Rdxf(135) = 76 : Gdxf(135) = 152 : Bdxf(135) = 152
        Rdxf(136) = 0 : Gdxf(136) = 127 : Bdxf(136) = 127
        Rdxf(137) = 63 : Gdxf(137) = 127 : Bdxf(137) = 127
        Rdxf(138) = 0 : Gdxf(138) = 76 : Bdxf(138) = 76
        Rdxf(139) = 38 : Gdxf(139) = 76 : Bdxf(139) = 76

        ' Between cyan and blue, blue holds the top while green falls: three quarters (191) at
        ' 140, half (127) at 150 and a quarter (63) at 160.
        Rdxf(140) = 0 : Gdxf(140) = 191 : Bdxf(140) = 255
        Rdxf(141) = 127 : Gdxf(141) = 223 : Bdxf(141) = 255
        Rdxf(142) = 0 : Gdxf(142) = 153 : Bdxf(142) = 204
        Rdxf(143) = 102 : Gdxf(143) = 178 : Bdxf(143) = 204
        Rdxf(144) = 0 : Gdxf(144) = 114 : Bdxf(144) = 152
        Rdxf(145) = 76 : Gdxf(145) = 133 : Bdxf(145) = 152
        Rdxf(146) = 0 : Gdxf(146) = 95 : Bdxf(146) = 127
        Rdxf(147) = 63 : Gdxf(147) = 111 : Bdxf(147) = 127
        Rdxf(148) = 0 : Gdxf(148) = 57 : Bdxf(148) = 76
        Rdxf(149) = 38 : Gdxf(149) = 66 : Bdxf(149) = 76

        ' Block 150 is block 70 rotated: (127,255,0) becomes (0,127,255), and tint 71 =
        ' (191,255,127) becomes 151 = (127,191,255).
        Rdxf(150) = 0 : Gdxf(150) = 127 : Bdxf(150) = 255
        Rdxf(151) = 127 : Gdxf(151) = 191 : Bdxf(151) = 255
        Rdxf(152) = 0 : Gdxf(152) = 102 : Bdxf(152) = 204
        Rdxf(153) = 102 : Gdxf(153) = 153 : Bdxf(153) = 204
        Rdxf(154) = 0 : Gdxf(154) = 76 : Bdxf(154) = 152
        Rdxf(155) = 76 : Gdxf(155) = 114 : Bdxf(155) = 152
        Rdxf(156) = 0 : Gdxf(156) = 63 : Bdxf(156) = 127
        Rdxf(157) = 63 : Gdxf(157) = 95 : Bdxf(157) = 127
        Rdxf(158) = 0 : Gdxf(158) = 38 : Bdxf(158) = 76
        Rdxf(159) = 38 : Gdxf(159) = 57 : Bdxf(159) = 76

        ' Block 160 is block 80 rotated, so 88 = (19,76,0) becomes 168 = (0,19,76).
        Rdxf(160) = 0 : Gdxf(160) = 63 : Bdxf(160) = 255
        Rdxf(161) = 127 : Gdxf(161) = 159 : Bdxf(161) = 255
        Rdxf(162) = 0 : Gdxf(162) = 51 : Bdxf(162) = 204
        Rdxf(163) = 102 : Gdxf(163) = 127 : Bdxf(163) = 204
        Rdxf(164) = 0 : Gdxf(164) = 38 : Bdxf(164) = 152
        Rdxf(165) = 76 : Gdxf(165) = 95 : Bdxf(165) = 152
        Rdxf(166) = 0 : Gdxf(166) = 31 : Bdxf(166) = 127
        Rdxf(167) = 63 : Gdxf(167) = 79 : Bdxf(167) = 127
        Rdxf(168) = 0 : Gdxf(168) = 19 : Bdxf(168) = 76
        Rdxf(169) = 38 : Gdxf(169) = 47 : Bdxf(169) = 76

        ' Pure blue repeats index 5. With red and green both zero, the tint rows lift them
        ' together, so 173 = (102,102,204).
        Rdxf(170) = 0 : Gdxf(170) = 0 : Bdxf(170) = 255
        Rdxf(171) = 127 : Gdxf(171) = 127 : Bdxf(171) = 255
        Rdxf(172) = 0 : Gdxf(172) = 0 : Bdxf(172) = 204
        Rdxf(173) = 102 : Gdxf(173) = 102 : Bdxf(173) = 204
        Rdxf(174) = 0 : Gdxf(174) = 0 : Bdxf(174) = 152
        Rdxf(175) = 76 : Gdxf(175) = 76 : Bdxf(175) = 152
        Rdxf(176) = 0 : Gdxf(176) = 0 : Bdxf(176) = 127
        Rdxf(177) = 63 : Gdxf(177) = 63 : Bdxf(177) = 127
        Rdxf(178) = 0 : Gdxf(178) = 0 : Bdxf(178) = 76
        Rdxf(179) = 38 : Gdxf(179) = 38 : Bdxf(179) = 76

        ' Blocks 180 to 200 raise red toward magenta by a quarter, a half and three quarters of
        ' blue. Block 180 has red 63 at the 255 level and 51 at the 204 level.
        Rdxf(180) = 63 : Gdxf(180) = 0 : Bdxf(180) = 255
        Rdxf(181) = 159 : Gdxf(181) = 127 : Bdxf(181) = 255
        Rdxf(182) = 51 : Gdxf(182) = 0 : Bdxf(182) = 204
        Rdxf(183) = 127 : Gdxf(183) = 102 : Bdxf(183) = 204
        Rdxf(184) = 38 : Gdxf(184) = 0 : Bdxf(184) = 152
        Rdxf(185) = 95 : Gdxf(185) = 76 : Bdxf(185) = 152
        Rdxf(186) = 31 : Gdxf(186) = 0 : Bdxf(186) = 127
        Rdxf(187) = 79 : Gdxf(187) = 63 : Bdxf(187) = 127
        Rdxf(188) = 19 : Gdxf(188) = 0 : Bdxf(188) = 76
        Rdxf(189) = 47 : Gdxf(189) = 38 : Bdxf(189) = 76

        ' Block 190 is the half step: 192 = (102,0,204), the rotation of 112 = (0,204,102).
        Rdxf(190) = 127 : Gdxf(190) = 0 : Bdxf(190) = 255
        Rdxf(191) = 191 : Gdxf(191) = 127 : Bdxf(191) = 255
        Rdxf(192) = 102 : Gdxf(192) = 0 : Bdxf(192) = 204
        Rdxf(193) = 153 : Gdxf(193) = 102 : Bdxf(193) = 204
        Rdxf(194) = 76 : Gdxf(194) = 0 : Bdxf(194) = 152
        Rdxf(195) = 114 : Gdxf(195) = 76 : Bdxf(195) = 152
        Rdxf(196) = 63 : Gdxf(196) = 0 : Bdxf(196) = 127
        Rdxf(197) = 95 : Gdxf(197) = 63 : Bdxf(197) = 127
        Rdxf(198) = 38 : Gdxf(198) = 0 : Bdxf(198) = 76
        Rdxf(199) = 57 : Gdxf(199) = 38 : Bdxf(199) = 76

        ' Block 200 is block 120 rotated: (0,255,191) becomes (191,0,255), three quarters of red
        ' against full blue.
        Rdxf(200) = 191 : Gdxf(200) = 0 : Bdxf(200) = 255
        Rdxf(201) = 223 : Gdxf(201) = 127 : Bdxf(201) = 255
        Rdxf(202) = 153 : Gdxf(202) = 0 : Bdxf(202) = 204
        Rdxf(203) = 178 : Gdxf(203) = 102 : Bdxf(203) = 204
        Rdxf(204) = 114 : Gdxf(204) = 0 : Bdxf(204) = 152
        Rdxf(205) = 133 : Gdxf(205) = 76 : Bdxf(205) = 152
        Rdxf(206) = 95 : Gdxf(206) = 0 : Bdxf(206) = 127
        Rdxf(207) = 111 : Gdxf(207) = 63 : Bdxf(207) = 127
        Rdxf(208) = 57 : Gdxf(208) = 0 : Bdxf(208) = 76
        Rdxf(209) = 66 : Gdxf(209) = 38 : Bdxf(209) = 76

        ' Magenta repeats index 6, the last of the six repeats. Its tint 211 = (255,127,255) lifts
        ' only green.
        Rdxf(210) = 255 : Gdxf(210) = 0 : Bdxf(210) = 255
        Rdxf(211) = 255 : Gdxf(211) = 127 : Bdxf(211) = 255
        Rdxf(212) = 204 : Gdxf(212) = 0 : Bdxf(212) = 204
        Rdxf(213) = 204 : Gdxf(213) = 102 : Bdxf(213) = 204
        Rdxf(214) = 152 : Gdxf(214) = 0 : Bdxf(214) = 152
        Rdxf(215) = 152 : Gdxf(215) = 76 : Bdxf(215) = 152
        Rdxf(216) = 127 : Gdxf(216) = 0 : Bdxf(216) = 127
        Rdxf(217) = 127 : Gdxf(217) = 63 : Bdxf(217) = 127
        Rdxf(218) = 76 : Gdxf(218) = 0 : Bdxf(218) = 76
        Rdxf(219) = 76 : Gdxf(219) = 38 : Bdxf(219) = 76

        ' In the last three blocks red holds the top and blue falls: three quarters (191) at 220,
        ' half (127) at 230 and a quarter (63) at 240. One more step of the same rule would give
        ' pure red, the colour of block 10.
        Rdxf(220) = 255 : Gdxf(220) = 0 : Bdxf(220) = 191
        Rdxf(221) = 255 : Gdxf(221) = 127 : Bdxf(221) = 223
        Rdxf(222) = 204 : Gdxf(222) = 0 : Bdxf(222) = 153
        Rdxf(223) = 204 : Gdxf(223) = 102 : Bdxf(223) = 178
        Rdxf(224) = 152 : Gdxf(224) = 0 : Bdxf(224) = 114
        Rdxf(225) = 152 : Gdxf(225) = 76 : Bdxf(225) = 133
        Rdxf(226) = 127 : Gdxf(226) = 0 : Bdxf(226) = 95
        Rdxf(227) = 127 : Gdxf(227) = 63 : Bdxf(227) = 111
        Rdxf(228) = 76 : Gdxf(228) = 0 : Bdxf(228) = 57
        Rdxf(229) = 76 : Gdxf(229) = 38 : Bdxf(229) = 66

        ' Block 230 is block 150 rotated: (0,127,255) becomes (255,0,127), and tint 231 =
        ' (255,127,191) keeps red at the top.
        Rdxf(230) = 255 : Gdxf(230) = 0 : Bdxf(230) = 127
        Rdxf(231) = 255 : Gdxf(231) = 127 : Bdxf(231) = 191
        Rdxf(232) = 204 : Gdxf(232) = 0 : Bdxf(232) = 102
        Rdxf(233) = 204 : Gdxf(233) = 102 : Bdxf(233) = 153
        Rdxf(234) = 152 : Gdxf(234) = 0 : Bdxf(234) = 76
        Rdxf(235) = 152 : Gdxf(235) = 76 : Bdxf(235) = 114
        Rdxf(236) = 127 : Gdxf(236) = 0 : Bdxf(236) = 63
        Rdxf(237) = 127 : Gdxf(237) = 63 : Bdxf(237) = 95
        Rdxf(238) = 76 : Gdxf(238) = 0 : Bdxf(238) = 38
        Rdxf(239) = 76 : Gdxf(239) = 38 : Bdxf(239) = 57

        ' Block 240 mirrors block 20 with green and blue exchanged: 242 = (204,0,51) against 22 =
        ' (204,51,0).
        Rdxf(240) = 255 : Gdxf(240) = 0 : Bdxf(240) = 63
        Rdxf(241) = 255 : Gdxf(241) = 127 : Bdxf(241) = 159
        Rdxf(242) = 204 : Gdxf(242) = 0 : Bdxf(242) = 51
        Rdxf(243) = 204 : Gdxf(243) = 102 : Bdxf(243) = 127
        Rdxf(244) = 152 : Gdxf(244) = 0 : Bdxf(244) = 38
        Rdxf(245) = 152 : Gdxf(245) = 76 : Bdxf(245) = 95
        Rdxf(246) = 127 : Gdxf(246) = 0 : Bdxf(246) = 31
        Rdxf(247) = 127 : Gdxf(247) = 63 : Bdxf(247) = 79
        Rdxf(248) = 76 : Gdxf(248) = 0 : Bdxf(248) = 19
        ' Index 249 is the last coloured entry, the tint of (76,0,19). Red stays 76, green rises
        ' to 38, and blue rises to 19 + 57 / 2 = 47.5, rounded down to 47.
        Rdxf(249) = 76 : Gdxf(249) = 38 : Bdxf(249) = 47

        ' Indexes 250 to 255 are greys with all three channels equal. They rise from 51 to white
        ' at 255 in steps of about 41: 51, 91, 132, 173, 214, 255.
        Rdxf(250) = 51 : Gdxf(250) = 51 : Bdxf(250) = 51
        ' The ramp values differ from the block shade levels. 91 and 132 are not top channels of
        ' any block, and 51 appears in blocks only as a quarter channel, such as green at 22,
        ' never as a grey.
        Rdxf(251) = 91 : Gdxf(251) = 91 : Bdxf(251) = 91
        Rdxf(252) = 132 : Gdxf(252) = 132 : Bdxf(252) = 132
        Rdxf(253) = 173 : Gdxf(253) = 173 : Bdxf(253) = 173
        Rdxf(254) = 214 : Gdxf(254) = 214 : Bdxf(254) = 214
        ' Index 255 is white, the only entry with every channel at 255, and the grey ramp ends on
        ' it.
        Rdxf(255) = 255 : Gdxf(255) = 255 : Bdxf(255) = 255

    End Sub


End Class
