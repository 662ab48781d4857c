Imports System.Data.OleDb
Imports System.Speech.Synthesis
Imports System.Text.RegularExpressions
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Container for designer components; Dispose releases it only when disposing is True and it
    ''' has been created.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Returns the normalized sentence followed by space-separated variant tokens collected in
    ''' Doplnky. Steps run in a fixed order: optional contraction, spelling fixes, ordinal
    ''' and digit handling, units, extra variants, then space cleanup. For example, "i am 12" with
    ''' zkracuj True becomes " i'm 12 ", then " i'm  twelve ". The variants " 12" and " i am" are
    ''' collected along the way, so the result is "i'm twelve 12 i am".
    ''' </summary>
    Function ZkratDopln(Vstup As String, zkracuj As Boolean) As String
        ' Collects the alternative words and phrases that are added after the normalized sentence;
        ' it starts empty, so a sentence with no triggers is returned alone.
        Dim Doplnky As String = ""

        ' Keeps the unpadded, unmodified input so it can be appended as a variant when a
        ' contraction was produced.
        Dim SlovoPuvodni = Vstup
        ' Stays True only while no run of three or more digits is found, and it gates the
        ' digit-to-word conversion below.
        Dim Cisla = True
        ' Padding with spaces lets the " word " patterns match the first and last word as well.
        Vstup = " " & Vstup & " "

        '-------------------------------------------------------------------------------ZKRACOVACÍ DOPLŇKY
        If zkracuj Then
            ' VB Replace compares case-sensitively by default, so these lowercase patterns match
            ' only lowercase text. Two-word negations are handled first, before pronoun and verb
            ' forms.
            Vstup = Replace(Vstup, " are not ", " aren't ")
            Vstup = Replace(Vstup, " cannot ", " can't ")
            Vstup = Replace(Vstup, " could not ", " couldn't ")
            Vstup = Replace(Vstup, " did not ", " didn't ")
            Vstup = Replace(Vstup, " does not ", " doesn't ")
            Vstup = Replace(Vstup, " do not ", " don't ")
            Vstup = Replace(Vstup, " had not ", " hadn't ")
            Vstup = Replace(Vstup, " has not ", " hasn't ")
            Vstup = Replace(Vstup, " have not ", " haven't ")
            Vstup = Replace(Vstup, " should not ", " shouldn't ")
            Vstup = Replace(Vstup, " was not ", " wasn't ")
            Vstup = Replace(Vstup, " were not ", " weren't ")
            Vstup = Replace(Vstup, " will not ", " won't ")
            Vstup = Replace(Vstup, " would not ", " wouldn't ")

            Vstup = Replace(Vstup, " is not ", " isn't ")
            Vstup = Replace(Vstup, " he will ", " he'll ")
            Vstup = Replace(Vstup, " i will ", " i'll ")
            Vstup = Replace(Vstup, " it will ", " it'll ")
            Vstup = Replace(Vstup, " she will ", " she'll ")
            Vstup = Replace(Vstup, " they will ", " they'll ")
            Vstup = Replace(Vstup, " we will ", " we'll ")
            Vstup = Replace(Vstup, " you will ", " you'll ")
            Vstup = Replace(Vstup, " it is ", " it's ")
            Vstup = Replace(Vstup, " he is ", " he's ")
            Vstup = Replace(Vstup, " she is ", " she's ")
            Vstup = Replace(Vstup, " that is ", " that's ")
            Vstup = Replace(Vstup, " there is ", " there's ")
            Vstup = Replace(Vstup, " what is ", " what's ")
            Vstup = Replace(Vstup, " where is ", " where's ")
            Vstup = Replace(Vstup, " who is ", " who's ")

            Vstup = Replace(Vstup, " i am ", " i'm ")
            Vstup = Replace(Vstup, " i have ", " i've ")
            Vstup = Replace(Vstup, " we are ", " we're ")
            Vstup = Replace(Vstup, " you are ", " you're ")

            Vstup = Replace(Vstup, " let us ", " let's ")

            Vstup = Replace(Vstup, "'re n't ", " aren't ")
        End If

        '-------------------------------------------------------------------------------OSTATNÍ DOPLŇKY
        Vstup = Replace(Vstup, "goodnight", "good night")

        Vstup = Replace(Vstup, "colour", "color")
        Vstup = Replace(Vstup, "colourful", "colorful")
        Vstup = Replace(Vstup, "favourite", "favorite")
        Vstup = Replace(Vstup, "fairytale", "fairy tale")

        Vstup = Replace(Vstup, "the order", "the order the older")

        ' Hyphens become spaces, so hyphenated numbers and compounds are split into separate words
        ' before the checks below.
        Vstup = Replace(Vstup, "-", " ")

        '-----------------------------------------------------------------------------------------sloupec pomlček
        If Vstup.Contains(" 12th ") Then Doplnky += " 12th"
        If Vstup.Contains(" 15th ") Then Doplnky += " 15th"
        If Vstup.Contains(" 16th ") Then Doplnky += " 16th"
        If Vstup.Contains(" 17th ") Then Doplnky += " 17th"
        If Vstup.Contains(" 18th ") Then Doplnky += " 18th"
        If Vstup.Contains(" 19th ") Then Doplnky += " 19th"
        If Vstup.Contains(" 20th ") Then Doplnky += " 20th"
        If Vstup.Contains(" 21st ") Then Doplnky += " 21st"

        ' "12th", "20th" and "21st" are replaced before "1st" and "2nd". Otherwise "21st" would
        ' match "1st" and become "2first".
        Vstup = Replace(Vstup, "12th", "twelfth")
        Vstup = Replace(Vstup, "20th", "twentieth")
        Vstup = Replace(Vstup, "21st", "twenty first")

        Vstup = Replace(Vstup, "1st", "first")
        Vstup = Replace(Vstup, "2nd", "second")
        Vstup = Replace(Vstup, "3rd", "third")

        ' Decades are spelled out before single digits are replaced, which would otherwise split
        ' "50s" into separate digit words.
        Vstup = Replace(Vstup, "50s", "fifties")
        Vstup = Replace(Vstup, "60s", "sixties")
        Vstup = Replace(Vstup, "70s", "seventies")
        Vstup = Replace(Vstup, "80s", "eighties")
        Vstup = Replace(Vstup, "90s", "nineties")

        ' A four-digit run also satisfies the three-digit check below, so "1990" adds both "
        ' thousand" and " hundred and". Cisla then stays False, and the digits are left in place.
        If Regex.IsMatch(Vstup, "[0-9][0-9][0-9][0-9]") Then
            Doplnky += " thousand"
            Cisla = False
        End If
        If Regex.IsMatch(Vstup, "[0-9][0-9][0-9]") Then
            Doplnky += " hundred and"
            Cisla = False
        End If

        ' These patterns match a digit pair anywhere, including inside longer numbers. For
        ' example, "1990" also adds " ninety" through the 9[0-9] pattern.
        If Regex.IsMatch(Vstup, "2[0-9]") Then Doplnky += " twenty"
        If Regex.IsMatch(Vstup, "3[0-9]") Then Doplnky += " thirty"
        If Regex.IsMatch(Vstup, "4[0-9]") Then Doplnky += " forty"
        If Regex.IsMatch(Vstup, "5[0-9]") Then Doplnky += " fifty"
        If Regex.IsMatch(Vstup, "6[0-9]") Then Doplnky += " sixty"
        If Regex.IsMatch(Vstup, "7[0-9]") Then Doplnky += " seventy"
        If Regex.IsMatch(Vstup, "8[0-9]") Then Doplnky += " eighty"
        If Regex.IsMatch(Vstup, "9[0-9]") Then Doplnky += " ninety"

        ' Digits are spelled out only when no number of three or more digits was found.
        If Cisla Then

            ' Only standalone numbers between spaces are recorded as digit variants, before they
            ' are rewritten.
            If Vstup.Contains(" 0 ") Then Doplnky += " 0"
            If Vstup.Contains(" 1 ") Then Doplnky += " 1"
            If Vstup.Contains(" 2 ") Then Doplnky += " 2"
            If Vstup.Contains(" 3 ") Then Doplnky += " 3"
            If Vstup.Contains(" 4 ") Then Doplnky += " 4"
            If Vstup.Contains(" 5 ") Then Doplnky += " 5"
            If Vstup.Contains(" 6 ") Then Doplnky += " 6"
            If Vstup.Contains(" 7 ") Then Doplnky += " 7"
            If Vstup.Contains(" 8 ") Then Doplnky += " 8"
            If Vstup.Contains(" 9 ") Then Doplnky += " 9"

            If Vstup.Contains(" 10 ") Then Doplnky += " 10"
            If Vstup.Contains(" 11 ") Then Doplnky += " 11"
            If Vstup.Contains(" 12 ") Then Doplnky += " 12"
            If Vstup.Contains(" 13 ") Then Doplnky += " 13"
            If Vstup.Contains(" 14 ") Then Doplnky += " 14"
            If Vstup.Contains(" 15 ") Then Doplnky += " 15"
            If Vstup.Contains(" 16 ") Then Doplnky += " 16"
            If Vstup.Contains(" 17 ") Then Doplnky += " 17"
            If Vstup.Contains(" 18 ") Then Doplnky += " 18"
            If Vstup.Contains(" 19 ") Then Doplnky += " 19"

            ' Ten to nineteen are replaced before single digits, so "15" becomes "fifteen" rather
            ' than "one five". Each word gets a leading space so it separates from attached text.
            ' For example, " 5km " becomes "  fivekm " here and "  five kilometers " after the
            ' unit step.
            Vstup = Replace(Vstup, "10", " ten")
            Vstup = Replace(Vstup, "11", " eleven")
            Vstup = Replace(Vstup, "12", " twelve")
            Vstup = Replace(Vstup, "13", " thirteen")
            Vstup = Replace(Vstup, "14", " fourteen")
            Vstup = Replace(Vstup, "15", " fifteen")
            Vstup = Replace(Vstup, "16", " sixteen")
            Vstup = Replace(Vstup, "17", " seventeen")
            Vstup = Replace(Vstup, "18", " eighteen")
            Vstup = Replace(Vstup, "19", " nineteen")

            Vstup = Replace(Vstup, "1", " one")
            ' Only a 2 followed by a space is replaced here; any other 2 is left for the digit
            ' cleanup below.
            Vstup = Replace(Vstup, "2 ", " two ")
            Vstup = Replace(Vstup, "3", " three")
            Vstup = Replace(Vstup, "4", " four")
            Vstup = Replace(Vstup, "5", " five")

            Vstup = Replace(Vstup, "6", " six")
            Vstup = Replace(Vstup, "7", " seven")
            Vstup = Replace(Vstup, "8", " eight")
            Vstup = Replace(Vstup, "9", " nine")
            Vstup = Replace(Vstup, "0", " zero")

            ' Any digit still remaining after the word replacements is turned into a space.
            Vstup = Regex.Replace(Vstup, "[0-9]", " ")
        End If

        Vstup = Replace(Vstup, "€", " euros ")
        Vstup = Replace(Vstup, "$", " dollars ")
        ' Sentences containing "background" skip this step, since that word contains "kg".
        If Not Vstup.Contains("background") Then Vstup = Replace(Vstup, "kg", " kilograms")
        Vstup = Replace(Vstup, "km", " kilometers")
        Vstup = Replace(Vstup, "%", " percent")

        Vstup = Replace(Vstup, ":", " a quarter to half past ")

        '-----------------------------------------------------------------------------------------sloupec hláskových poplatků
        If Vstup.Contains(" to ") Then Doplnky += " two"

        ' Singular nouns add their plural form as an extra accepted word.
        If Vstup.Contains(" man ") Then Doplnky += " men"
        If Vstup.Contains(" woman ") Then Doplnky += " women"

        ' British and American spellings add each other, so either one in the answer yields both.
        If Vstup.Contains("theatre") Then Doplnky += " theater"
        If Vstup.Contains("theater") Then Doplnky += " theatre"
        If Vstup.Contains("oclock") Then Doplnky += " o'clock"

        If Vstup.Contains("checks") Then Doplnky += " czechs"

        If Vstup.Contains("jewellery") Then Doplnky += " jewelry"
        If Vstup.Contains("cell phone") Then Doplnky += " cellphone"
        If Vstup.Contains("everyday") Then Doplnky += " every day"
        If Vstup.Contains("traveller") Then Doplnky += " traveler"
        If Vstup.Contains("travelling") Then Doplnky += " traveling"
        If Vstup.Contains("cancelled") Then Doplnky += " canceled"
        If Vstup.Contains("neighbour") Then Doplnky += " neighbor"
        If Vstup.Contains("neighbours") Then Doplnky += " neighbors"
        If Vstup.Contains("desert") Then Doplnky += " dessert"
        If Vstup.Contains("scarred") Then Doplnky += " scared"
        If Vstup.Contains("politician") Then Doplnky += " politican"

        If Vstup.Contains("cafe") Then Doplnky += " café"
        If Vstup.Contains("cafes") Then Doplnky += " cafés"

        If Vstup.Contains("advice") Then Doplnky += " advise"
        If Vstup.Contains("would have") Then Doplnky += " would've"

        If Vstup.Contains("rocket") Then Doplnky += " racket"
        If Vstup.Contains("rockets") Then Doplnky += " rackets"

        If Vstup.Contains("checkup") Then Doplnky += " check up"
        If Vstup.Contains("checkups") Then Doplnky += " check ups"
        If Vstup.Contains("seat belt") Then Doplnky += " seatbelt"
        If Vstup.Contains("seat belts") Then Doplnky += " seatbelts"

        If Vstup.Contains("cancelling") Then Doplnky += " canceling"

        If Vstup.Contains("they are") Then Doplnky += " they're"

        If Vstup.Contains("moustache") Then Doplnky += " mustache"
        If Vstup.Contains("take out") Then Doplnky += " takeout"
        If Vstup.Contains("ways") Then Doplnky += " vase"
        If Vstup.Contains("race") Then Doplnky += " vase"
        If Vstup.Contains("hard working") Then Doplnky += " hardworking"
        If Vstup.Contains("stomach ache") Then Doplnky += " stomachache"

        If Vstup.Contains("grandmother") Then Doplnky += " grandma"
        If Vstup.Contains("co workers") Then Doplnky += " coworkers"
        If Vstup.Contains("co worker") Then Doplnky += " coworker"
        If Vstup.Contains("leveled of") Then Doplnky += " leveled off"
        If Vstup.Contains("leveling of") Then Doplnky += " leveling off"
        If Vstup.Contains("base") Then Doplnky += " vase"
        If Vstup.Contains("okay") Then Doplnky += " ok"

        '-----------------------------------------------------------------------------------------sloupec tvarů s apostrofem
        If Vstup.Contains("i'm") Then Doplnky += " i am"
        If Vstup.Contains("i've") Then Doplnky += " i have"

        ' The specific forms "it's" and "who's" are checked first. Only when neither appears does
        ' any other "'s" add a bare " is", so at most one of these three is added.
        If Vstup.Contains("it's") Then
            Doplnky += " it is"
        ElseIf Vstup.Contains("who's") Then
            Doplnky += " who is"
        Else
            If Vstup.Contains("'s") Then Doplnky += " is"
        End If

        ' The same first-match-wins chain applies here. A generic " not" is added only when none
        ' of the listed contractions is present.
        If Vstup.Contains("aren't") Then
            Doplnky += " are not"
        ElseIf Vstup.Contains("hadn't") Then
            Doplnky += " had not"
        ElseIf Vstup.Contains("hasn't") Then
            Doplnky += " has not"
        ElseIf Vstup.Contains("didn't") Then
            Doplnky += " did not"
        ElseIf Vstup.Contains("you're") Then
            Doplnky += " you are"
        ElseIf Vstup.Contains("weren't") Then
            Doplnky += " were not"
        Else
            If Vstup.Contains("n't") Then Doplnky += " not"
        End If

        If Vstup.Contains("'ll") Then Doplnky += " will"
        If Vstup.Contains("'ve") Then Doplnky += " have"
        If Vstup.Contains("'re") Then Doplnky += " are"

        ' Unlike the word variants, these lines append a whole copy of the current sentence with
        ' the phrase contracted.
        If Vstup.Contains("we will") Then Doplnky += (Replace(Vstup, " we will ", " we'll "))
        If Vstup.Contains("it will") Then Doplnky += (Replace(Vstup, " it will ", " it'll "))
        If Vstup.Contains("it would") Then Doplnky += (Replace(Vstup, " it would ", " it'd "))
        If Vstup.Contains("want") Then Doplnky += (Replace(Vstup, " want ", " won't "))

        ' The original input is appended so that the uncontracted wording remains matchable.
        If Vstup.Contains("there's") Then Doplnky += " " & SlovoPuvodni
        If Vstup.Contains("we'll") Then Doplnky += " " & SlovoPuvodni

        '-----------------------------------------------------------------------------------------ODEsLÁNÍ
        Vstup = System.Text.RegularExpressions.Regex.Replace(Vstup, " {2,}", " ").Trim

        ' Logging happens here, after cleanup, so the box shows exactly the returned text.
        If Ladeni Then
            RichTextBox1.AppendText(Vstup & Doplnky & vbNewLine)
            RichTextBox1.ScrollToCaret()
        End If

        ' The variants start with a space or the original text, so they follow the sentence as
        ' extra words.
        Return Vstup & Doplnky

    End Function

    ''' <summary>
    ''' Standard form disposal: components are released only when disposing, and the base form is
    ''' disposed in Finally even if that fails.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
