Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb
Imports System.Math
Imports VB = Microsoft.VisualBasic
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
	'点滅
	Private Sub Blinktable()


		'売り気配レート点滅
		If Blink_kakaku_Text_0count > 0 Then
			' Each box below follows one rule on every call. A counter above zero picks a single
			' frame: odd shows the inverted colours, even shows the normal colours. The counter is
			' then cleared. A box therefore stays inverted for exactly one call after its counter
			' is set to an odd value, and the next call restores it. Boxes are handled
			' independently, so their order here does not matter. This method sets control
			' properties directly, so it must run on the thread that created the form's controls.
			If Blink_kakaku_Text_0count Mod 2 = 0 Then
				' Only a positive even counter reaches this branch. For a counter of 2, 2 Mod 2 is
				' 0, so the box gets the same pale yellow background and black text as the Else
				' branch below. The counter is then cleared, so an even value causes no visible
				' change; only odd values show a flash. The three-argument FromArgb builds an
				' opaque colour with alpha 255, so the BackColor setter's check for transparent
				' colours never applies here.
				_kakaku_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                ' Black is built here as FromArgb(0, 0, 0), not taken from Color.Black.
                ' Color.Equals compares more than the channels, so a named colour and an ARGB
                ' colour with the same red, green and blue values are not equal. Code that tests
                ' this property by equality must therefore build its colour the same way.
                _kakaku_Text_0.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
				' Inverted frame for boxes 0, 1, 2 and 4: black background with pale yellow text,
				' the reverse of their normal pale yellow background with black text.
				_kakaku_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                ' Worked case: a counter of 1 or 3 gives Mod 2 = 1 and lands here, so the box
                ' shows black with pale yellow text until the next call. The next call restores
                ' the normal colours because the statement after this If block has already set the
                ' counter to 0.
                _kakaku_Text_0.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
			' Clearing the counter is what ends the flash. Without it the box would keep whichever
			' colour the parity chose until something else changed the counter. The counter is
			' cleared, not decremented, so a value of 5 gives the same single frame as a value of
			' 1.
			Blink_kakaku_Text_0count = 0
		Else
			' A counter of zero or below takes this branch, so a negative counter also means no
			' flash. This branch runs on every idle call, so any colour set on this box elsewhere
			' is replaced by the normal colours on the next call.
			_kakaku_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            ' Every branch writes both properties together. A box therefore never mixes the
            ' background of one state with the text of the other, such as pale yellow text on a
            ' pale yellow background, which would hide the value.
            _kakaku_Text_0.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
		' Same two-state pattern and colours as box 0.
		If Blink_kakaku_Text_1count > 0 Then
			' The Mod test runs only after the counter passes the greater-than-zero check, so the
			' remainder here is always 0 or 1. In VB the sign of Mod follows the dividend, so -3
			' Mod 2 is -1. The outer test keeps such values out, which is why every block checks
			' the counter before it checks parity.
			If Blink_kakaku_Text_1count Mod 2 = 0 Then
				' This even branch and the Else branch below write the same colours, so box 1
				' looks the same whether its counter was 2, 4 or 0 on entry.
				_kakaku_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kakaku_Text_1.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
				' The two assignments run back to back on the UI thread without yielding. The
				' moment when BackColor is already black but ForeColor is still black is therefore
				' never painted. The box is redrawn only after this method returns and the message
				' loop handles the paint request the property change raised.
				_kakaku_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kakaku_Text_1.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
			' After this assignment box 1 has no pending flash. A second call with no new counter
			' value takes the Else branch and restores pale yellow with black text. Setting the
			' counter to 1 again before the next call repeats the single inverted frame.
			Blink_kakaku_Text_1count = 0
		Else
			' Box 1 shows this look between flashes. Because the Else branch runs on every call
			' with no counter set, box 1 keeps this look from one call to the next.
			_kakaku_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kakaku_Text_1.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
		' Same two-state pattern and colours as box 0.
		If Blink_kakaku_Text_2count > 0 Then
			' Box 2 is handled exactly like boxes 0 and 1. Each box has its own counter, so
			' setting Blink_kakaku_Text_2count to 1 flashes only this box and leaves boxes 0, 1,
			' 3, 4 and 5 at their resting colours.
			If Blink_kakaku_Text_2count Mod 2 = 0 Then
				_kakaku_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kakaku_Text_2.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
				' Worked sequence for box 2: a counter of 1 on the first call gives black with
				' pale yellow text and sets the counter to 0. The second call finds 0 and shows
				' pale yellow with black text, and further calls repeat that until the counter is
				' set again.
				_kakaku_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kakaku_Text_2.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
			Blink_kakaku_Text_2count = 0
		Else
			_kakaku_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kakaku_Text_2.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
		' Box 3 keeps red as its marking colour in both states. Normally it shows red text on pale
		' yellow; the inverted frame shows a red background with pale yellow text.
		If Blink_kakaku_Text_3count > 0 Then
			' The test is the same as for the black and pale yellow boxes; only the colour pair
			' differs. Each block repeats the rule instead of calling shared code, so a change to
			' the flash rule has to be made in every block of both sets.
			If Blink_kakaku_Text_3count Mod 2 = 0 Then
				' With an even counter box 3 gets a pale yellow background and red text, the same
				' as its resting state in the Else branch below, so an even value shows nothing.
				_kakaku_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
				_kakaku_Text_3.ForeColor = System.Drawing.Color.Red
			Else
				' The inverted frame is the exact swap of the normal fore and back colours, so the
				' text stays readable in both states.
				_kakaku_Text_3.BackColor = System.Drawing.Color.Red
                ' The inverted frame for box 3 reuses the resting background value as its text
                ' colour. The two states therefore share exactly two colours and differ only in
                ' which one is the foreground.
                _kakaku_Text_3.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
			Blink_kakaku_Text_3count = 0
		Else
			' Box 3 rests on the same pale yellow background as boxes 0, 1, 2 and 4; only the text
			' colour sets it apart.
			_kakaku_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
			' This normal look must match the even-count branch above. Otherwise an even counter
			' would leave the box looking different from a box with no flash at all.
			_kakaku_Text_3.ForeColor = System.Drawing.Color.Red
		End If
		' Same two-state pattern and colours as box 0.
		If Blink_kakaku_Text_4count > 0 Then
			' Box 4 returns to the black and pale yellow pair used by boxes 0 to 2. For a counter
			' of 6, 6 Mod 2 is 0, so box 4 keeps its resting colours and the counter is cleared
			' without any visible frame.
			If Blink_kakaku_Text_4count Mod 2 = 0 Then
				_kakaku_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kakaku_Text_4.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
				_kakaku_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kakaku_Text_4.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
			' The counter is cleared whether the frame just shown was inverted or resting, so no
			' counter value keeps box 4 flashing past this call.
			Blink_kakaku_Text_4count = 0
		Else
			_kakaku_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kakaku_Text_4.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
		' Box 5 mirrors box 3 with blue in place of red: blue text on pale yellow normally, and a
		' blue background with pale yellow text when inverted.
		If Blink_kakaku_Text_5count > 0 Then
			' Blue is the text colour at rest and the background of the inverted frame, so for one
			' call the blue moves from the text to the background and then back.
			If Blink_kakaku_Text_5count Mod 2 = 0 Then
				_kakaku_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
				_kakaku_Text_5.ForeColor = System.Drawing.Color.Blue
			Else
				_kakaku_Text_5.BackColor = System.Drawing.Color.Blue
                _kakaku_Text_5.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
			' Clearing box 5's counter ends the first price group. The sale-rate group below uses
			' a white background instead of pale yellow, so colours should not be copied between
			' the two groups without checking the background.
			Blink_kakaku_Text_5count = 0
		Else
			_kakaku_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
			' Must match the even-count colours above so that the end of a flash is
			' indistinguishable from no flash.
			_kakaku_Text_5.ForeColor = System.Drawing.Color.Blue
		End If
		'売り希望レート変更点滅
		If Blink_uri_Text_0count > 0 Then
			' Boxes 0 to 7 of this group normally show blue text on a white background. The
			' inverted frame shows a blue background with white text.
			If Blink_uri_Text_0count Mod 2 = 0 Then
                ' Every white assignment in this method uses FromArgb(255, 255, 255), not
                ' Color.White, so all white boxes carry the same unnamed ARGB value. A test such
                ' as BackColor = Color.White would not match them under Color.Equals.
                _uri_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                ' With an even counter box 0 of this group shows blue text on white, the same as
                ' its resting colours, so counters of 2, 4 and so on leave no visible trace.
                _uri_Text_0.ForeColor = System.Drawing.Color.Blue
            Else
                _uri_Text_0.BackColor = System.Drawing.Color.Blue
                ' White text on blue forms the inverted frame. For a counter of 1 the box is blue
                ' on white before the call, white on blue after it, and blue on white again after
                ' the next call.
                _uri_Text_0.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
			' The counter is cleared after one frame, as in the price boxes, so the following call
			' brings back blue on white.
			Blink_uri_Text_0count = 0
		Else
            ' A zero or negative counter falls here, and the normal colours are reapplied on every
            ' call.
            _uri_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            ' Blue text at rest is the colour that the inverted frame moves into the background.
            ' Changing this resting colour also means changing the Blue background in the odd
            ' branch, or the swap is no longer exact.
            _uri_Text_0.ForeColor = System.Drawing.Color.Blue
        End If
		' Same pattern and colours as box 0 of this group.
		If Blink_uri_Text_1count > 0 Then
			' Box 1 of this group repeats the rule of box 0. Because the Mod test and the clear
			' act only on this box's own counter, two boxes whose counters are 1 and 2 in the same
			' call show one inverted frame and one resting frame.
			If Blink_uri_Text_1count Mod 2 = 0 Then
                _uri_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _uri_Text_1.ForeColor = System.Drawing.Color.Blue
            Else
                _uri_Text_1.BackColor = System.Drawing.Color.Blue
                _uri_Text_1.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
			Blink_uri_Text_1count = 0
		Else
            _uri_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _uri_Text_1.ForeColor = System.Drawing.Color.Blue
        End If
		' Same pattern and colours as box 0 of this group.
		If Blink_uri_Text_2count > 0 Then
			' Box 2 follows the same rule. A counter of 9 gives 9 Mod 2 = 1, so the box shows one
			' white-on-blue frame, and then the counter becomes 0.
			If Blink_uri_Text_2count Mod 2 = 0 Then
                _uri_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _uri_Text_2.ForeColor = System.Drawing.Color.Blue
            Else
                _uri_Text_2.BackColor = System.Drawing.Color.Blue
                _uri_Text_2.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
			Blink_uri_Text_2count = 0
		Else
            _uri_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _uri_Text_2.ForeColor = System.Drawing.Color.Blue
        End If
		' Same pattern and colours as box 0 of this group.
		If Blink_uri_Text_3count > 0 Then
			' In box 3 the even branch and the Else branch hold the same colour pair, so the two
			' must be changed together to keep an even counter invisible.
			If Blink_uri_Text_3count Mod 2 = 0 Then
                _uri_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _uri_Text_3.ForeColor = System.Drawing.Color.Blue
            Else
                _uri_Text_3.BackColor = System.Drawing.Color.Blue
                _uri_Text_3.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
			Blink_uri_Text_3count = 0
		Else
            _uri_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _uri_Text_3.ForeColor = System.Drawing.Color.Blue
        End If
		' Same pattern and colours as box 0 of this group.
		If Blink_uri_Text_4count > 0 Then
			' Box 4 of this group follows the same rule; a counter of 0 skips the Mod test and
			' goes straight to the resting colours.
			If Blink_uri_Text_4count Mod 2 = 0 Then
                _uri_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _uri_Text_4.ForeColor = System.Drawing.Color.Blue
            Else
                _uri_Text_4.BackColor = System.Drawing.Color.Blue
                _uri_Text_4.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
			Blink_uri_Text_4count = 0
		Else
            _uri_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _uri_Text_4.ForeColor = System.Drawing.Color.Blue
        End If
		' Same pattern and colours as box 0 of this group.
		If Blink_uri_Text_5count > 0 Then
			' For box 5, a counter that stays at 0 changes nothing visible, yet both colours are
			' still reassigned on every call.
			If Blink_uri_Text_5count Mod 2 = 0 Then
                _uri_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _uri_Text_5.ForeColor = System.Drawing.Color.Blue
            Else
                _uri_Text_5.BackColor = System.Drawing.Color.Blue
                _uri_Text_5.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
			Blink_uri_Text_5count = 0
		Else
            _uri_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _uri_Text_5.ForeColor = System.Drawing.Color.Blue
        End If
		' Same pattern and colours as box 0 of this group.
		If Blink_uri_Text_6count > 0 Then
			' Box 6 follows the same rule; its counter is read once and cleared in the same call,
			' so a value set while this block runs is handled on the next call.
			If Blink_uri_Text_6count Mod 2 = 0 Then
                _uri_Text_6.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _uri_Text_6.ForeColor = System.Drawing.Color.Blue
            Else
                _uri_Text_6.BackColor = System.Drawing.Color.Blue
                _uri_Text_6.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
			Blink_uri_Text_6count = 0
		Else
            _uri_Text_6.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _uri_Text_6.ForeColor = System.Drawing.Color.Blue
        End If
		' Same pattern and colours as box 0 of this group.
		If Blink_uri_Text_7count > 0 Then
			' Box 7 is the last box of this group with a plain counter. Box 8 below adds a numeric
			' comparison before choosing its colour.
			If Blink_uri_Text_7count Mod 2 = 0 Then
                _uri_Text_7.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _uri_Text_7.ForeColor = System.Drawing.Color.Blue
            Else
                _uri_Text_7.BackColor = System.Drawing.Color.Blue
                _uri_Text_7.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
			Blink_uri_Text_7count = 0
		Else
            _uri_Text_7.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            ' Resting colours of box 7, the last of the blue-on-white boxes; boxes 8 to 15 of this
            ' group rest in black on white.
            _uri_Text_7.ForeColor = System.Drawing.Color.Blue
        End If
        ' Box 8's flash colour depends on its own rate compared with NewDdeBeforeFxData, so it
        ' flashes only when the counter is set and both values pass IsNumeric. VB's And evaluates
        ' all three operands, but IsNumeric does not throw. CDec below is reached only after both
        ' checks pass. If either value is not numeric, the Else branch runs and the counter is
        ' left untouched, so a pending flash stays pending until both values parse.
        If Blink_uri_Text_8count > 0 And IsNumeric(_uri_Text_8.Text) And IsNumeric(NewDdeBeforeFxData) = True Then
            ' A rate strictly above the feed value flashes red; an equal or lower rate flashes
            ' blue. For example, a rate of 110.25 against a feed value of 110.20 gives red, and
            ' 110.20 against 110.20 gives blue. CDec parses text using the current culture's
            ' number format.
            If CDec(_uri_Text_8.Text) > CDec(NewDdeBeforeFxData) Then
                ' Even counter: white background with the direction colour as text. Odd counter:
                ' the direction colour as background with white text.
                If Blink_uri_Text_8count Mod 2 = 0 Then
                    ' With an even counter on the above branch, box 8 gets a white background with
                    ' red text. Unlike the other groups this is not the resting look, because the
                    ' Else branch below rests in black text. An even counter therefore does change
                    ' box 8 for one call, tinting its text red.
                    _uri_Text_8.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                    _uri_Text_8.ForeColor = System.Drawing.Color.Red
                Else
                    ' Odd counter on the above branch: for example, a counter of 1 with text
                    ' 110.30 against a feed value of 110.25 gives a red background with white text
                    ' for one call.
                    _uri_Text_8.BackColor = System.Drawing.Color.Red
                    _uri_Text_8.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                End If
            Else
                ' Even counter: white background with the direction colour as text. Odd counter:
                ' the direction colour as background with white text.
                If Blink_uri_Text_8count Mod 2 = 0 Then
                    ' Even counter on the equal-or-below branch: white with blue text. This also
                    ' differs from the black resting text, so box 8 shows the direction for one
                    ' call even without inversion.
                    _uri_Text_8.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                    _uri_Text_8.ForeColor = System.Drawing.Color.Blue
                Else
                    ' Odd counter, equal or below: a counter of 3 with 110.20 against 110.25 gives
                    ' a blue background with white text. An equal value such as 110.250 against
                    ' 110.25 also lands here, because decimal comparison ignores trailing zeros.
                    _uri_Text_8.BackColor = System.Drawing.Color.Blue
                    _uri_Text_8.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                End If

            End If
            ' The counter is cleared only on the numeric path above, after one frame has been
            ' shown.
            Blink_uri_Text_8count = 0
        Else
            ' The resting look is black text, not red or blue. The above-or-below colour therefore
            ' appears only on the single call that handles a set counter. Between flashes the box
            ' gives no hint of direction.
            _uri_Text_8.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            ' Worked edge case: if the box holds text such as abc, IsNumeric returns False, so
            ' this branch runs even with a counter of 1. The box shows black on white and the
            ' counter stays at 1, so the frame appears on the first later call in which both
            ' values are numeric.
            _uri_Text_8.ForeColor = System.Drawing.Color.Black
        End If
        ' Boxes 9 to 15 of this group have no counter here. They are set to white with black text
        ' on every call, so any colour given to them elsewhere lasts only until the next call.
        _uri_Text_9.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        ' These fourteen assignments have no condition, so they run on every call and replace any
        ' earlier colours, initial ones included, as soon as the method first runs.
        _uri_Text_9.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _uri_Text_10.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _uri_Text_10.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _uri_Text_11.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _uri_Text_11.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _uri_Text_12.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _uri_Text_12.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        ' Box 13 uses FromArgb(0, 0, 0) for black while box 8 rests in Color.Black. The same
        ' visible black is therefore held as two different Color values in this group, which
        ' matters to any equality test on ForeColor.
        _uri_Text_13.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _uri_Text_13.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _uri_Text_14.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _uri_Text_14.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _uri_Text_15.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _uri_Text_15.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        '売り回数変更点滅
        _kai_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        ' Boxes 0 to 7 of the count group have no counter here. They are reset to white with black
        ' text on every call.
        _kai_Text_0.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        ' Because these resets have no condition, count boxes 0 to 7 rest in black text while
        ' boxes 8 to 15 rest in red text, so at rest the colour alone tells the two halves of the
        ' group apart.
        _kai_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _kai_Text_1.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _kai_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _kai_Text_2.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _kai_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _kai_Text_3.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _kai_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _kai_Text_4.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _kai_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _kai_Text_5.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _kai_Text_6.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _kai_Text_6.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _kai_Text_7.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _kai_Text_7.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        ' Boxes 8 to 15 of the count group normally show red text on white. The inverted frame
        ' shows a red background with white text.
        If Blink_kai_Text_8count > 0 Then
            ' Count box 8 flashes in red and white. With a counter of 1, the first call shows a
            ' red background with white text and clears the counter; the second call shows red
            ' text on white.
            If Blink_kai_Text_8count Mod 2 = 0 Then
                ' Even counter: red text on white, the same as rest, so nothing visible changes on
                ' count box 8 when its counter is even.
                _kai_Text_8.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _kai_Text_8.ForeColor = System.Drawing.Color.Red
            Else
                _kai_Text_8.BackColor = System.Drawing.Color.Red
                _kai_Text_8.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            ' The counter is cleared after one frame, as in the other groups.
            Blink_kai_Text_8count = 0
        Else
            ' Must match the even-count colours so that the end of a flash looks the same as no
            ' flash.
            _kai_Text_8.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _kai_Text_8.ForeColor = System.Drawing.Color.Red
        End If
        ' Same pattern and colours as box 8 of the count group.
        If Blink_kai_Text_9count > 0 Then
            ' Count box 9 follows the same rule as box 8. Each count box from 8 to 15 has its own
            ' counter named by its index, so adding a box means adding a counter and a block here.
            If Blink_kai_Text_9count Mod 2 = 0 Then
                _kai_Text_9.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _kai_Text_9.ForeColor = System.Drawing.Color.Red
            Else
                _kai_Text_9.BackColor = System.Drawing.Color.Red
                _kai_Text_9.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_kai_Text_9count = 0
        Else
            _kai_Text_9.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _kai_Text_9.ForeColor = System.Drawing.Color.Red
        End If
        ' Same pattern and colours as box 8 of the count group.
        If Blink_kai_Text_10count > 0 Then
            ' For count box 10, a counter of 0 or below leaves the box red on white, and the Mod
            ' test is never reached for such values.
            If Blink_kai_Text_10count Mod 2 = 0 Then
                _kai_Text_10.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _kai_Text_10.ForeColor = System.Drawing.Color.Red
            Else
                _kai_Text_10.BackColor = System.Drawing.Color.Red
                _kai_Text_10.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_kai_Text_10count = 0
        Else
            _kai_Text_10.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _kai_Text_10.ForeColor = System.Drawing.Color.Red
        End If
        ' Same pattern and colours as box 8 of the count group.
        If Blink_kai_Text_11count > 0 Then
            If Blink_kai_Text_11count Mod 2 = 0 Then
                _kai_Text_11.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _kai_Text_11.ForeColor = System.Drawing.Color.Red
            Else
                _kai_Text_11.BackColor = System.Drawing.Color.Red
                _kai_Text_11.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_kai_Text_11count = 0
        Else
            _kai_Text_11.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _kai_Text_11.ForeColor = System.Drawing.Color.Red
        End If
        ' Same pattern and colours as box 8 of the count group.
        If Blink_kai_Text_12count > 0 Then
            ' Count box 12: a counter of 12 gives 12 Mod 2 = 0 and shows the resting colours,
            ' while 13 gives one inverted frame; both are then cleared to 0.
            If Blink_kai_Text_12count Mod 2 = 0 Then
                _kai_Text_12.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _kai_Text_12.ForeColor = System.Drawing.Color.Red
            Else
                _kai_Text_12.BackColor = System.Drawing.Color.Red
                _kai_Text_12.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_kai_Text_12count = 0
        Else
            _kai_Text_12.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _kai_Text_12.ForeColor = System.Drawing.Color.Red
        End If
        ' Same pattern and colours as box 8 of the count group.
        If Blink_kai_Text_13count > 0 Then
            If Blink_kai_Text_13count Mod 2 = 0 Then
                _kai_Text_13.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _kai_Text_13.ForeColor = System.Drawing.Color.Red
            Else
                _kai_Text_13.BackColor = System.Drawing.Color.Red
                _kai_Text_13.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_kai_Text_13count = 0
        Else
            _kai_Text_13.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _kai_Text_13.ForeColor = System.Drawing.Color.Red
        End If
        ' Same pattern and colours as box 8 of the count group.
        If Blink_kai_Text_14count > 0 Then
            ' Count box 14 follows the same rule. Its inverted background, Color.Red, is opaque,
            ' so the setter's check for transparent colours does not apply.
            If Blink_kai_Text_14count Mod 2 = 0 Then
                _kai_Text_14.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _kai_Text_14.ForeColor = System.Drawing.Color.Red
            Else
                _kai_Text_14.BackColor = System.Drawing.Color.Red
                _kai_Text_14.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_kai_Text_14count = 0
        Else
            _kai_Text_14.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _kai_Text_14.ForeColor = System.Drawing.Color.Red
        End If
        ' Same pattern and colours as box 8 of the count group.
        If Blink_kai_Text_15count > 0 Then
            ' Count box 15 is the last of the first count group; after it the method turns to the
            ' start-rate group, which goes back to pale yellow backgrounds.
            If Blink_kai_Text_15count Mod 2 = 0 Then
                _kai_Text_15.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _kai_Text_15.ForeColor = System.Drawing.Color.Red
            Else
                _kai_Text_15.BackColor = System.Drawing.Color.Red
                _kai_Text_15.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_kai_Text_15count = 0
        Else
            _kai_Text_15.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            ' Resting red text on white for the last count box. Together with the unconditional
            ' resets above, every box of the first count group has had both colours written by
            ' this point in each call.
            _kai_Text_15.ForeColor = System.Drawing.Color.Red
        End If
        '開始レートと主張変更点滅
        If Blink_kehaine_Text_0count > 0 Then
            ' Most boxes in this group use the price-box colours: pale yellow with black text
            ' normally, and black with pale yellow text when inverted. Boxes 7 and 8 differ.
            If Blink_kehaine_Text_0count Mod 2 = 0 Then
                ' Even counter in the start-rate group: pale yellow with black text, the same as
                ' the resting colours. A counter of 4 gives 4 Mod 2 = 0, so nothing visible
                ' changes and the counter is then cleared.
                _kehaine_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine_Text_0.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                ' Inverted frame for box 0: a counter of 1 gives a black background with pale
                ' yellow text for one call.
                _kehaine_Text_0.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            ' The counter is cleared after one frame, so the next call restores pale yellow with
            ' black text.
            Blink_kehaine_Text_0count = 0
        Else
            _kehaine_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine_Text_0.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Same pattern and colours as box 0 of this group.
        If Blink_kehaine_Text_1count > 0 Then
            ' Box 1 is independent of box 0; both can show the inverted frame in the same call if
            ' both counters are odd.
            If Blink_kehaine_Text_1count Mod 2 = 0 Then
                _kehaine_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine_Text_1.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine_Text_1.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine_Text_1count = 0
        Else
            _kehaine_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine_Text_1.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Same pattern and colours as box 0 of this group.
        If Blink_kehaine_Text_2count > 0 Then
            If Blink_kehaine_Text_2count Mod 2 = 0 Then
                _kehaine_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine_Text_2.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine_Text_2.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine_Text_2count = 0
        Else
            _kehaine_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine_Text_2.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Same pattern and colours as box 0 of this group.
        If Blink_kehaine_Text_3count > 0 Then
            ' Box 3 of this group follows the same rule; clearing its counter does not touch the
            ' counters of its neighbours.
            If Blink_kehaine_Text_3count Mod 2 = 0 Then
                _kehaine_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine_Text_3.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine_Text_3.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine_Text_3count = 0
        Else
            _kehaine_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine_Text_3.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Same pattern and colours as box 0 of this group.
        If Blink_kehaine_Text_4count > 0 Then
            If Blink_kehaine_Text_4count Mod 2 = 0 Then
                _kehaine_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine_Text_4.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine_Text_4.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine_Text_4count = 0
        Else
            _kehaine_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine_Text_4.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Same pattern and colours as box 0 of this group.
        If Blink_kehaine_Text_5count > 0 Then
            ' Box 5: for a counter of 5, 5 Mod 2 = 1 gives one inverted frame, then 0.
            If Blink_kehaine_Text_5count Mod 2 = 0 Then
                _kehaine_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine_Text_5.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine_Text_5.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine_Text_5count = 0
        Else
            _kehaine_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine_Text_5.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Same pattern and colours as box 0 of this group.
        If Blink_kehaine_Text_6count > 0 Then
            If Blink_kehaine_Text_6count Mod 2 = 0 Then
                _kehaine_Text_6.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine_Text_6.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine_Text_6.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine_Text_6.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine_Text_6count = 0
        Else
            _kehaine_Text_6.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine_Text_6.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Box 7 keeps blue as its marking colour: blue text on pale yellow normally, and a blue
        ' background with pale yellow text when inverted.
        If Blink_kehaine_Text_7count > 0 Then
            ' Even counter on box 7: blue text on pale yellow, the same as its resting state.
            If Blink_kehaine_Text_7count Mod 2 = 0 Then
                _kehaine_Text_7.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine_Text_7.ForeColor = System.Drawing.Color.Blue
            Else
                ' Odd counter on box 7: a blue background with pale yellow text. Box 8 uses red,
                ' so odd counters on boxes 7 and 8 in the same call show one blue block and one
                ' red block side by side.
                _kehaine_Text_7.BackColor = System.Drawing.Color.Blue
                _kehaine_Text_7.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine_Text_7count = 0
        Else
            _kehaine_Text_7.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            ' Must match the even-count colours of box 7.
            _kehaine_Text_7.ForeColor = System.Drawing.Color.Blue
        End If
        ' Box 8 keeps red as its marking colour: red text on pale yellow normally, and a red
        ' background with pale yellow text when inverted.
        If Blink_kehaine_Text_8count > 0 Then
            ' Box 8 rests in red text and its even branch matches that, so an even counter leaves
            ' it unchanged.
            If Blink_kehaine_Text_8count Mod 2 = 0 Then
                _kehaine_Text_8.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine_Text_8.ForeColor = System.Drawing.Color.Red
            Else
                _kehaine_Text_8.BackColor = System.Drawing.Color.Red
                _kehaine_Text_8.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine_Text_8count = 0
        Else
            _kehaine_Text_8.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            ' Must match the even-count colours of box 8.
            _kehaine_Text_8.ForeColor = System.Drawing.Color.Red
        End If
        ' Boxes 9 to 15 return to the plain pale yellow and black pattern of box 0.
        If Blink_kehaine_Text_9count > 0 Then
            ' Box 9 goes back to the plain pair: a counter of 1 gives black with pale yellow text,
            ' and any even value shows nothing.
            If Blink_kehaine_Text_9count Mod 2 = 0 Then
                _kehaine_Text_9.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine_Text_9.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine_Text_9.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine_Text_9.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine_Text_9count = 0
        Else
            _kehaine_Text_9.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine_Text_9.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Boxes 10 to 15 differ from box 0 only by index. A colour change to this plain pattern
        ' has to be made in all fourteen plain boxes, 0 to 6 and 9 to 15, to keep the group alike.
        If Blink_kehaine_Text_10count > 0 Then
            If Blink_kehaine_Text_10count Mod 2 = 0 Then
                _kehaine_Text_10.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine_Text_10.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine_Text_10.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine_Text_10.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine_Text_10count = 0
        Else
            _kehaine_Text_10.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine_Text_10.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Box 11: a counter of 11 gives 11 Mod 2 = 1, one inverted frame, and then the counter
        ' becomes 0.
        If Blink_kehaine_Text_11count > 0 Then
            If Blink_kehaine_Text_11count Mod 2 = 0 Then
                _kehaine_Text_11.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine_Text_11.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine_Text_11.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine_Text_11.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine_Text_11count = 0
        Else
            _kehaine_Text_11.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine_Text_11.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' A negative counter for box 12, such as -1, fails the greater-than-zero test and gets the
        ' resting colours. The counter itself is not changed, so it stays at -1 until something
        ' sets it again.
        If Blink_kehaine_Text_12count > 0 Then
            If Blink_kehaine_Text_12count Mod 2 = 0 Then
                _kehaine_Text_12.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine_Text_12.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine_Text_12.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine_Text_12.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine_Text_12count = 0
        Else
            _kehaine_Text_12.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine_Text_12.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Box 13 follows the same rule; only a positive odd value ever shows the black background.
        If Blink_kehaine_Text_13count > 0 Then
            If Blink_kehaine_Text_13count Mod 2 = 0 Then
                _kehaine_Text_13.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine_Text_13.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine_Text_13.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine_Text_13.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine_Text_13count = 0
        Else
            _kehaine_Text_13.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine_Text_13.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Box 14 follows the same rule; its counter is cleared only inside this If, never in the
        ' Else branch.
        If Blink_kehaine_Text_14count > 0 Then
            If Blink_kehaine_Text_14count Mod 2 = 0 Then
                _kehaine_Text_14.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine_Text_14.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine_Text_14.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine_Text_14.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine_Text_14count = 0
        Else
            _kehaine_Text_14.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine_Text_14.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Box 15 is the last box of the first start-rate group. The second set below repeats all
        ' four groups with a 2 in each control and counter name.
        If Blink_kehaine_Text_15count > 0 Then
            If Blink_kehaine_Text_15count Mod 2 = 0 Then
                _kehaine_Text_15.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine_Text_15.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine_Text_15.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine_Text_15.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine_Text_15count = 0
        Else
            _kehaine_Text_15.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine_Text_15.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If

        '売り気配レート点滅２
        If Blink_kakaku2_Text_0count > 0 Then
            ' The second set repeats the first set box for box with the same colours. A colour
            ' change made to one set needs the same change in the other to keep the two sets
            ' alike.
            If Blink_kakaku2_Text_0count Mod 2 = 0 Then
                ' Second price set, box 0: the same even and odd rule applies, so a counter of 2
                ' on this box gives no visible change, as in the first set.
                _kakaku2_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kakaku2_Text_0.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kakaku2_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kakaku2_Text_0.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kakaku2_Text_0count = 0
        Else
            _kakaku2_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kakaku2_Text_0.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' The first and second sets use separate counters, so setting Blink_kakaku_Text_1count
        ' flashes only the first set's box 1 and leaves this one at rest.
        If Blink_kakaku2_Text_1count > 0 Then
            If Blink_kakaku2_Text_1count Mod 2 = 0 Then
                _kakaku2_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kakaku2_Text_1.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kakaku2_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kakaku2_Text_1.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kakaku2_Text_1count = 0
        Else
            _kakaku2_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kakaku2_Text_1.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Box 2 of the second set: a counter of 1 inverts it for one call; its first-set twin is
        ' unaffected.
        If Blink_kakaku2_Text_2count > 0 Then
            If Blink_kakaku2_Text_2count Mod 2 = 0 Then
                _kakaku2_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kakaku2_Text_2.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kakaku2_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kakaku2_Text_2.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kakaku2_Text_2count = 0
        Else
            _kakaku2_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kakaku2_Text_2.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' As in the first set, box 3 keeps red in both states.
        If Blink_kakaku2_Text_3count > 0 Then
            ' Even counter on second-set box 3: pale yellow with red text, the same as its resting
            ' state.
            If Blink_kakaku2_Text_3count Mod 2 = 0 Then
                _kakaku2_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kakaku2_Text_3.ForeColor = System.Drawing.Color.Red
            Else
                _kakaku2_Text_3.BackColor = System.Drawing.Color.Red
                _kakaku2_Text_3.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kakaku2_Text_3count = 0
        Else
            _kakaku2_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kakaku2_Text_3.ForeColor = System.Drawing.Color.Red
        End If
        ' Box 4 of the second set uses the black and pale yellow pair, the same as boxes 0 to 2.
        If Blink_kakaku2_Text_4count > 0 Then
            If Blink_kakaku2_Text_4count Mod 2 = 0 Then
                _kakaku2_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kakaku2_Text_4.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kakaku2_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kakaku2_Text_4.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kakaku2_Text_4count = 0
        Else
            _kakaku2_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kakaku2_Text_4.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' As in the first set, box 5 keeps blue in both states.
        If Blink_kakaku2_Text_5count > 0 Then
            ' Second-set box 5: an odd counter gives a blue background with pale yellow text for
            ' one call.
            If Blink_kakaku2_Text_5count Mod 2 = 0 Then
                _kakaku2_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kakaku2_Text_5.ForeColor = System.Drawing.Color.Blue
            Else
                _kakaku2_Text_5.BackColor = System.Drawing.Color.Blue
                _kakaku2_Text_5.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kakaku2_Text_5count = 0
        Else
            _kakaku2_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            ' End of the second price set. As in the first set, box 5 rests in blue text, box 3 in
            ' red, and boxes 0, 1, 2 and 4 in black.
            _kakaku2_Text_5.ForeColor = System.Drawing.Color.Blue
        End If
        '売り希望レート変更点滅２
        If Blink_uri2_Text_0count > 0 Then
            ' Same blue-on-white pattern as the first set's rate boxes 0 to 7.
            If Blink_uri2_Text_0count Mod 2 = 0 Then
                ' Even counter on second-set rate box 0: blue text on white, identical to rest, so
                ' nothing visible changes.
                _uri2_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _uri2_Text_0.ForeColor = System.Drawing.Color.Blue
            Else
                _uri2_Text_0.BackColor = System.Drawing.Color.Blue
                _uri2_Text_0.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            ' The counter is cleared after one frame.
            Blink_uri2_Text_0count = 0
        Else
            _uri2_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _uri2_Text_0.ForeColor = System.Drawing.Color.Blue
        End If
        ' Rate box 1 of the second set follows the same rule; its counter is separate from
        ' Blink_uri_Text_1count.
        If Blink_uri2_Text_1count > 0 Then
            If Blink_uri2_Text_1count Mod 2 = 0 Then
                _uri2_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _uri2_Text_1.ForeColor = System.Drawing.Color.Blue
            Else
                _uri2_Text_1.BackColor = System.Drawing.Color.Blue
                _uri2_Text_1.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_uri2_Text_1count = 0
        Else
            _uri2_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _uri2_Text_1.ForeColor = System.Drawing.Color.Blue
        End If
        If Blink_uri2_Text_2count > 0 Then
            If Blink_uri2_Text_2count Mod 2 = 0 Then
                _uri2_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _uri2_Text_2.ForeColor = System.Drawing.Color.Blue
            Else
                _uri2_Text_2.BackColor = System.Drawing.Color.Blue
                _uri2_Text_2.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_uri2_Text_2count = 0
        Else
            _uri2_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _uri2_Text_2.ForeColor = System.Drawing.Color.Blue
        End If
        ' Box 3: a counter of 3 gives one white-on-blue frame and is then cleared.
        If Blink_uri2_Text_3count > 0 Then
            If Blink_uri2_Text_3count Mod 2 = 0 Then
                _uri2_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _uri2_Text_3.ForeColor = System.Drawing.Color.Blue
            Else
                _uri2_Text_3.BackColor = System.Drawing.Color.Blue
                _uri2_Text_3.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_uri2_Text_3count = 0
        Else
            _uri2_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _uri2_Text_3.ForeColor = System.Drawing.Color.Blue
        End If
        If Blink_uri2_Text_4count > 0 Then
            If Blink_uri2_Text_4count Mod 2 = 0 Then
                _uri2_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _uri2_Text_4.ForeColor = System.Drawing.Color.Blue
            Else
                _uri2_Text_4.BackColor = System.Drawing.Color.Blue
                _uri2_Text_4.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_uri2_Text_4count = 0
        Else
            _uri2_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _uri2_Text_4.ForeColor = System.Drawing.Color.Blue
        End If
        ' Box 5 follows the same rule; a negative counter is left unchanged and the box stays blue
        ' on white.
        If Blink_uri2_Text_5count > 0 Then
            If Blink_uri2_Text_5count Mod 2 = 0 Then
                _uri2_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _uri2_Text_5.ForeColor = System.Drawing.Color.Blue
            Else
                _uri2_Text_5.BackColor = System.Drawing.Color.Blue
                _uri2_Text_5.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_uri2_Text_5count = 0
        Else
            _uri2_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _uri2_Text_5.ForeColor = System.Drawing.Color.Blue
        End If
        If Blink_uri2_Text_6count > 0 Then
            If Blink_uri2_Text_6count Mod 2 = 0 Then
                _uri2_Text_6.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _uri2_Text_6.ForeColor = System.Drawing.Color.Blue
            Else
                _uri2_Text_6.BackColor = System.Drawing.Color.Blue
                _uri2_Text_6.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_uri2_Text_6count = 0
        Else
            _uri2_Text_6.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _uri2_Text_6.ForeColor = System.Drawing.Color.Blue
        End If
        ' Box 7 is the last plain rate box in the second set; box 8 below adds the numeric
        ' comparison.
        If Blink_uri2_Text_7count > 0 Then
            If Blink_uri2_Text_7count Mod 2 = 0 Then
                _uri2_Text_7.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _uri2_Text_7.ForeColor = System.Drawing.Color.Blue
            Else
                _uri2_Text_7.BackColor = System.Drawing.Color.Blue
                _uri2_Text_7.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_uri2_Text_7count = 0
        Else
            _uri2_Text_7.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _uri2_Text_7.ForeColor = System.Drawing.Color.Blue
        End If
        ' Same rule as the first set's box 8, but the comparison value is PositionDdeBeforeFxData.
        ' If either value is not numeric, the counter is left untouched and the box rests in black
        ' on white.
        If Blink_uri2_Text_8count > 0 And IsNumeric(_uri2_Text_8.Text) And IsNumeric(PositionDdeBeforeFxData) = True Then
            ' Strictly above gives red; equal or below gives blue. For example, 1.1050 against
            ' 1.1049 gives red, and 1.1049 against 1.1049 gives blue.
            If CDec(_uri2_Text_8.Text) > CDec(PositionDdeBeforeFxData) Then
                ' Parity is tested inside each direction branch, so box 8 has four possible
                ' frames: white with red text, red with white text, white with blue text and blue
                ' with white text.
                If Blink_uri2_Text_8count Mod 2 = 0 Then
                    ' Even counter above the position value: red text on white, visible for one
                    ' call because the resting text is black.
                    _uri2_Text_8.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                    _uri2_Text_8.ForeColor = System.Drawing.Color.Red
                Else
                    ' Odd counter above: for example, a counter of 1 with 1.1052 against 1.1049
                    ' gives a red background with white text.
                    _uri2_Text_8.BackColor = System.Drawing.Color.Red
                    _uri2_Text_8.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                End If
            Else
                If Blink_uri2_Text_8count Mod 2 = 0 Then
                    ' Even counter at or below: blue text on white for one call, then black text
                    ' again once the counter is cleared.
                    _uri2_Text_8.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                    _uri2_Text_8.ForeColor = System.Drawing.Color.Blue
                Else
                    ' Odd counter at or below: 1.1049 against 1.1050 with a counter of 5 lands
                    ' here, giving a blue background with white text.
                    _uri2_Text_8.BackColor = System.Drawing.Color.Blue
                    _uri2_Text_8.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                End If

            End If
            ' The counter is cleared only on the numeric path, after one frame.
            Blink_uri2_Text_8count = 0
        Else
            ' The resting look is black text, so the direction colour shows only during the
            ' one-call flash.
            _uri2_Text_8.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            ' Worked edge case: if PositionDdeBeforeFxData holds text such as abc, IsNumeric
            ' returns False and box 8 stays black on white. Its counter keeps its value, so a
            ' later call with numeric values still shows the pending frame.
            _uri2_Text_8.ForeColor = System.Drawing.Color.Black
        End If
        ' Boxes 9 to 15 have no counter and are reset to white with black text on every call.
        _uri2_Text_9.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        ' Second-set boxes 9 to 15 hold no flash state; writing their colours here on each call
        ' keeps their resting look fixed at black on white.
        _uri2_Text_9.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _uri2_Text_10.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _uri2_Text_10.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _uri2_Text_11.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _uri2_Text_11.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _uri2_Text_12.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _uri2_Text_12.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        ' As in the first set, these boxes use FromArgb(0, 0, 0) for black while box 8 rests in
        ' Color.Black, so the two blacks are not equal under Color.Equals.
        _uri2_Text_13.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _uri2_Text_13.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _uri2_Text_14.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _uri2_Text_14.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _uri2_Text_15.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _uri2_Text_15.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        '売り回数変更点滅２
        _kai2_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        ' Boxes 0 to 7 of the second count group have no counter and are reset to white with black
        ' text on every call.
        _kai2_Text_0.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        ' The second count group keeps the first group's split: black on white for boxes 0 to 7
        ' and red on white for boxes 8 to 15.
        _kai2_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _kai2_Text_1.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _kai2_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _kai2_Text_2.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _kai2_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _kai2_Text_3.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _kai2_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _kai2_Text_4.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _kai2_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _kai2_Text_5.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _kai2_Text_6.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _kai2_Text_6.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        _kai2_Text_7.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
        _kai2_Text_7.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        ' Boxes 8 to 15 of the second count group mirror the first set: red text on white
        ' normally, and a red background with white text when inverted.
        If Blink_kai2_Text_8count > 0 Then
            ' Second-set count box 8: a counter of 1 gives a red background with white text for
            ' one call; an even counter leaves red on white.
            If Blink_kai2_Text_8count Mod 2 = 0 Then
                _kai2_Text_8.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _kai2_Text_8.ForeColor = System.Drawing.Color.Red
            Else
                _kai2_Text_8.BackColor = System.Drawing.Color.Red
                _kai2_Text_8.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            ' The counter is cleared after one frame.
            Blink_kai2_Text_8count = 0
        Else
            _kai2_Text_8.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _kai2_Text_8.ForeColor = System.Drawing.Color.Red
        End If
        ' Count box 9 of the second set follows the same rule and uses its own counter.
        If Blink_kai2_Text_9count > 0 Then
            If Blink_kai2_Text_9count Mod 2 = 0 Then
                _kai2_Text_9.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _kai2_Text_9.ForeColor = System.Drawing.Color.Red
            Else
                _kai2_Text_9.BackColor = System.Drawing.Color.Red
                _kai2_Text_9.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_kai2_Text_9count = 0
        Else
            _kai2_Text_9.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _kai2_Text_9.ForeColor = System.Drawing.Color.Red
        End If
        If Blink_kai2_Text_10count > 0 Then
            If Blink_kai2_Text_10count Mod 2 = 0 Then
                _kai2_Text_10.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _kai2_Text_10.ForeColor = System.Drawing.Color.Red
            Else
                _kai2_Text_10.BackColor = System.Drawing.Color.Red
                _kai2_Text_10.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_kai2_Text_10count = 0
        Else
            _kai2_Text_10.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _kai2_Text_10.ForeColor = System.Drawing.Color.Red
        End If
        ' Count box 11: for a counter of 11, 11 Mod 2 = 1 gives the inverted frame, then 0.
        If Blink_kai2_Text_11count > 0 Then
            If Blink_kai2_Text_11count Mod 2 = 0 Then
                _kai2_Text_11.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _kai2_Text_11.ForeColor = System.Drawing.Color.Red
            Else
                _kai2_Text_11.BackColor = System.Drawing.Color.Red
                _kai2_Text_11.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_kai2_Text_11count = 0
        Else
            _kai2_Text_11.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _kai2_Text_11.ForeColor = System.Drawing.Color.Red
        End If
        If Blink_kai2_Text_12count > 0 Then
            If Blink_kai2_Text_12count Mod 2 = 0 Then
                _kai2_Text_12.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _kai2_Text_12.ForeColor = System.Drawing.Color.Red
            Else
                _kai2_Text_12.BackColor = System.Drawing.Color.Red
                _kai2_Text_12.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_kai2_Text_12count = 0
        Else
            _kai2_Text_12.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _kai2_Text_12.ForeColor = System.Drawing.Color.Red
        End If
        ' Count box 13 follows the same rule; its Else branch also runs for negative counters,
        ' without changing them.
        If Blink_kai2_Text_13count > 0 Then
            If Blink_kai2_Text_13count Mod 2 = 0 Then
                _kai2_Text_13.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _kai2_Text_13.ForeColor = System.Drawing.Color.Red
            Else
                _kai2_Text_13.BackColor = System.Drawing.Color.Red
                _kai2_Text_13.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_kai2_Text_13count = 0
        Else
            _kai2_Text_13.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _kai2_Text_13.ForeColor = System.Drawing.Color.Red
        End If
        If Blink_kai2_Text_14count > 0 Then
            If Blink_kai2_Text_14count Mod 2 = 0 Then
                _kai2_Text_14.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _kai2_Text_14.ForeColor = System.Drawing.Color.Red
            Else
                _kai2_Text_14.BackColor = System.Drawing.Color.Red
                _kai2_Text_14.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_kai2_Text_14count = 0
        Else
            _kai2_Text_14.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            _kai2_Text_14.ForeColor = System.Drawing.Color.Red
        End If
        ' Count box 15 is the last count box of the second set.
        If Blink_kai2_Text_15count > 0 Then
            If Blink_kai2_Text_15count Mod 2 = 0 Then
                _kai2_Text_15.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
                _kai2_Text_15.ForeColor = System.Drawing.Color.Red
            Else
                _kai2_Text_15.BackColor = System.Drawing.Color.Red
                _kai2_Text_15.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            End If
            Blink_kai2_Text_15count = 0
        Else
            _kai2_Text_15.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(255, Byte))
            ' By this point every box of the second count group has had both colours written once
            ' in this call.
            _kai2_Text_15.ForeColor = System.Drawing.Color.Red
        End If
        '開始レートと主張変更点滅２
        If Blink_kehaine2_Text_0count > 0 Then
            ' The second set mirrors the first: pale yellow with black text for all boxes except 7
            ' (blue) and 8 (red).
            If Blink_kehaine2_Text_0count Mod 2 = 0 Then
                ' Even counter in the second start-rate group: pale yellow with black text, the
                ' same as rest.
                _kehaine2_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine2_Text_0.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                ' Odd counter: black background with pale yellow text for one call.
                _kehaine2_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine2_Text_0.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            ' The counter is cleared after one frame.
            Blink_kehaine2_Text_0count = 0
        Else
            _kehaine2_Text_0.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine2_Text_0.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        If Blink_kehaine2_Text_1count > 0 Then
            If Blink_kehaine2_Text_1count Mod 2 = 0 Then
                _kehaine2_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine2_Text_1.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine2_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine2_Text_1.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine2_Text_1count = 0
        Else
            _kehaine2_Text_1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine2_Text_1.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Box 2 of the second start-rate group follows the same rule and has its own counter.
        If Blink_kehaine2_Text_2count > 0 Then
            If Blink_kehaine2_Text_2count Mod 2 = 0 Then
                _kehaine2_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine2_Text_2.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine2_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine2_Text_2.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine2_Text_2count = 0
        Else
            _kehaine2_Text_2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine2_Text_2.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        If Blink_kehaine2_Text_3count > 0 Then
            If Blink_kehaine2_Text_3count Mod 2 = 0 Then
                _kehaine2_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine2_Text_3.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine2_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine2_Text_3.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine2_Text_3count = 0
        Else
            _kehaine2_Text_3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine2_Text_3.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Box 4: a counter of 4 gives 4 Mod 2 = 0, so nothing visible happens and the counter is
        ' cleared.
        If Blink_kehaine2_Text_4count > 0 Then
            If Blink_kehaine2_Text_4count Mod 2 = 0 Then
                _kehaine2_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine2_Text_4.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine2_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine2_Text_4.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine2_Text_4count = 0
        Else
            _kehaine2_Text_4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine2_Text_4.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        If Blink_kehaine2_Text_5count > 0 Then
            If Blink_kehaine2_Text_5count Mod 2 = 0 Then
                _kehaine2_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine2_Text_5.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine2_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine2_Text_5.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine2_Text_5count = 0
        Else
            _kehaine2_Text_5.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine2_Text_5.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Box 6 is the last plain box before the blue and red boxes 7 and 8.
        If Blink_kehaine2_Text_6count > 0 Then
            If Blink_kehaine2_Text_6count Mod 2 = 0 Then
                _kehaine2_Text_6.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine2_Text_6.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine2_Text_6.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine2_Text_6.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine2_Text_6count = 0
        Else
            _kehaine2_Text_6.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine2_Text_6.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Box 7 keeps blue in both states, as in the first set.
        If Blink_kehaine2_Text_7count > 0 Then
            ' Even counter on second-set box 7: blue text on pale yellow, the same as rest.
            If Blink_kehaine2_Text_7count Mod 2 = 0 Then
                _kehaine2_Text_7.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine2_Text_7.ForeColor = System.Drawing.Color.Blue
            Else
                ' Odd counter on box 7: blue background with pale yellow text for one call.
                _kehaine2_Text_7.BackColor = System.Drawing.Color.Blue
                _kehaine2_Text_7.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine2_Text_7count = 0
        Else
            _kehaine2_Text_7.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine2_Text_7.ForeColor = System.Drawing.Color.Blue
        End If
        ' Box 8 keeps red in both states, as in the first set.
        If Blink_kehaine2_Text_8count > 0 Then
            ' Even counter on second-set box 8: red text on pale yellow, the same as rest.
            If Blink_kehaine2_Text_8count Mod 2 = 0 Then
                _kehaine2_Text_8.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine2_Text_8.ForeColor = System.Drawing.Color.Red
            Else
                ' Odd counter on box 8: red background with pale yellow text for one call.
                _kehaine2_Text_8.BackColor = System.Drawing.Color.Red
                _kehaine2_Text_8.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine2_Text_8count = 0
        Else
            _kehaine2_Text_8.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine2_Text_8.ForeColor = System.Drawing.Color.Red
        End If
        ' Boxes 9 to 15 return to the plain pale yellow and black pattern.
        If Blink_kehaine2_Text_9count > 0 Then
            If Blink_kehaine2_Text_9count Mod 2 = 0 Then
                _kehaine2_Text_9.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine2_Text_9.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine2_Text_9.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine2_Text_9.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine2_Text_9count = 0
        Else
            _kehaine2_Text_9.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine2_Text_9.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Box 10 follows the same rule, with its own counter.
        If Blink_kehaine2_Text_10count > 0 Then
            If Blink_kehaine2_Text_10count Mod 2 = 0 Then
                _kehaine2_Text_10.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine2_Text_10.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine2_Text_10.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine2_Text_10.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine2_Text_10count = 0
        Else
            _kehaine2_Text_10.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine2_Text_10.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        If Blink_kehaine2_Text_11count > 0 Then
            If Blink_kehaine2_Text_11count Mod 2 = 0 Then
                _kehaine2_Text_11.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine2_Text_11.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine2_Text_11.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine2_Text_11.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine2_Text_11count = 0
        Else
            _kehaine2_Text_11.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine2_Text_11.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Box 12: a counter of 1 gives one inverted frame; a value of -2 skips the flash and stays
        ' -2.
        If Blink_kehaine2_Text_12count > 0 Then
            If Blink_kehaine2_Text_12count Mod 2 = 0 Then
                _kehaine2_Text_12.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine2_Text_12.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine2_Text_12.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine2_Text_12.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine2_Text_12count = 0
        Else
            _kehaine2_Text_12.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine2_Text_12.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        If Blink_kehaine2_Text_13count > 0 Then
            If Blink_kehaine2_Text_13count Mod 2 = 0 Then
                _kehaine2_Text_13.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine2_Text_13.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine2_Text_13.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine2_Text_13.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine2_Text_13count = 0
        Else
            _kehaine2_Text_13.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine2_Text_13.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Box 14 follows the same plain rule as boxes 9 to 13.
        If Blink_kehaine2_Text_14count > 0 Then
            If Blink_kehaine2_Text_14count Mod 2 = 0 Then
                _kehaine2_Text_14.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine2_Text_14.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine2_Text_14.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine2_Text_14.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine2_Text_14count = 0
        Else
            _kehaine2_Text_14.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            _kehaine2_Text_14.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If
        ' Box 15 is the last block of the method. It follows the same plain rule.
        If Blink_kehaine2_Text_15count > 0 Then
            If Blink_kehaine2_Text_15count Mod 2 = 0 Then
                _kehaine2_Text_15.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
                _kehaine2_Text_15.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
            Else
                _kehaine2_Text_15.BackColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
                _kehaine2_Text_15.ForeColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            End If
            Blink_kehaine2_Text_15count = 0
        Else
            _kehaine2_Text_15.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
            ' When this line runs, every box in both sets has had its BackColor and ForeColor
            ' written exactly once in this call. Every positive counter read here has been reset
            ' to 0, except the two rate box 8 counters whose values were not numeric.
            _kehaine2_Text_15.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(0, Byte))
        End If

	End Sub
End Class
