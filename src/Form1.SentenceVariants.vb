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
    ''' DoplnekSelectors2. Steps run in a fixed order: optional contraction, spelling fixes, ordinal
    ''' and digit handling, units, extra variants, then space cleanup. For example, "i am 12" with
    ''' zkracuj True becomes " i'm 12 ", then " i'm  twelve ". The variants " 12" and " i am" are
    ''' collected along the way, so the result is "i'm twelve 12 i am".
    ''' </summary>
    Function ZkratDopln(Vstup As String, zkracuj As Boolean) As String
        ' Collects the alternative words and phrases that are added after the normalized sentence;
        ' it starts empty, so a sentence with no triggers is returned alone.
        Dim DoplnekSelectors2 As String = ""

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
        If Vstup.Contains(" 12th ") Then DoplnekSelectors2 += " 12th"
        If Vstup.Contains(" 15th ") Then DoplnekSelectors2 += " 15th"
        If Vstup.Contains(" 16th ") Then DoplnekSelectors2 += " 16th"
        If Vstup.Contains(" 17th ") Then DoplnekSelectors2 += " 17th"
        If Vstup.Contains(" 18th ") Then DoplnekSelectors2 += " 18th"
        If Vstup.Contains(" 19th ") Then DoplnekSelectors2 += " 19th"
        If Vstup.Contains(" 20th ") Then DoplnekSelectors2 += " 20th"
        If Vstup.Contains(" 21st ") Then DoplnekSelectors2 += " 21st"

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
            DoplnekSelectors2 += " thousand"
            Cisla = False
        End If
        If Regex.IsMatch(Vstup, "[0-9][0-9][0-9]") Then
            DoplnekSelectors2 += " hundred and"
            Cisla = False
        End If

        ' These patterns match a digit pair anywhere, including inside longer numbers. For
        ' example, "1990" also adds " ninety" through the 9[0-9] pattern.
        If Regex.IsMatch(Vstup, "2[0-9]") Then DoplnekSelectors2 += " twenty"
        If Regex.IsMatch(Vstup, "3[0-9]") Then DoplnekSelectors2 += " thirty"
        If Regex.IsMatch(Vstup, "4[0-9]") Then DoplnekSelectors2 += " forty"
        If Regex.IsMatch(Vstup, "5[0-9]") Then DoplnekSelectors2 += " fifty"
        If Regex.IsMatch(Vstup, "6[0-9]") Then DoplnekSelectors2 += " sixty"
        If Regex.IsMatch(Vstup, "7[0-9]") Then DoplnekSelectors2 += " seventy"
        If Regex.IsMatch(Vstup, "8[0-9]") Then DoplnekSelectors2 += " eighty"
        If Regex.IsMatch(Vstup, "9[0-9]") Then DoplnekSelectors2 += " ninety"

        ' Digits are spelled out only when no number of three or more digits was found.
        If Cisla Then

            ' Only standalone numbers between spaces are recorded as digit variants, before they
            ' are rewritten.
            If Vstup.Contains(" 0 ") Then DoplnekSelectors2 += " 0"
            If Vstup.Contains(" 1 ") Then DoplnekSelectors2 += " 1"
            If Vstup.Contains(" 2 ") Then DoplnekSelectors2 += " 2"
            If Vstup.Contains(" 3 ") Then DoplnekSelectors2 += " 3"
            If Vstup.Contains(" 4 ") Then DoplnekSelectors2 += " 4"
            If Vstup.Contains(" 5 ") Then DoplnekSelectors2 += " 5"
            If Vstup.Contains(" 6 ") Then DoplnekSelectors2 += " 6"
            If Vstup.Contains(" 7 ") Then DoplnekSelectors2 += " 7"
            If Vstup.Contains(" 8 ") Then DoplnekSelectors2 += " 8"
            If Vstup.Contains(" 9 ") Then DoplnekSelectors2 += " 9"

            If Vstup.Contains(" 10 ") Then DoplnekSelectors2 += " 10"
            If Vstup.Contains(" 11 ") Then DoplnekSelectors2 += " 11"
            If Vstup.Contains(" 12 ") Then DoplnekSelectors2 += " 12"
            If Vstup.Contains(" 13 ") Then DoplnekSelectors2 += " 13"
            If Vstup.Contains(" 14 ") Then DoplnekSelectors2 += " 14"
            If Vstup.Contains(" 15 ") Then DoplnekSelectors2 += " 15"
            If Vstup.Contains(" 16 ") Then DoplnekSelectors2 += " 16"
            If Vstup.Contains(" 17 ") Then DoplnekSelectors2 += " 17"
            If Vstup.Contains(" 18 ") Then DoplnekSelectors2 += " 18"
            If Vstup.Contains(" 19 ") Then DoplnekSelectors2 += " 19"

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
        If Vstup.Contains(" to ") Then DoplnekSelectors2 += " two"

        ' Singular nouns add their plural form as an extra accepted word.
        If Vstup.Contains(" man ") Then DoplnekSelectors2 += " men"
        If Vstup.Contains(" woman ") Then DoplnekSelectors2 += " women"

        ' British and American spellings add each other, so either one in the answer yields both.
        If Vstup.Contains("theatre") Then DoplnekSelectors2 += " theater"
        If Vstup.Contains("theater") Then DoplnekSelectors2 += " theatre"
        If Vstup.Contains("oclock") Then DoplnekSelectors2 += " o'clock"

        If Vstup.Contains("checks") Then DoplnekSelectors2 += " czechs"

        If Vstup.Contains("jewellery") Then DoplnekSelectors2 += " jewelry"
        If Vstup.Contains("cell phone") Then DoplnekSelectors2 += " cellphone"
        If Vstup.Contains("everyday") Then DoplnekSelectors2 += " every day"
        If Vstup.Contains("traveller") Then DoplnekSelectors2 += " traveler"
        If Vstup.Contains("travelling") Then DoplnekSelectors2 += " traveling"
        If Vstup.Contains("cancelled") Then DoplnekSelectors2 += " canceled"
        If Vstup.Contains("neighbour") Then DoplnekSelectors2 += " neighbor"
        If Vstup.Contains("neighbours") Then DoplnekSelectors2 += " neighbors"
        If Vstup.Contains("desert") Then DoplnekSelectors2 += " dessert"
        If Vstup.Contains("scarred") Then DoplnekSelectors2 += " scared"
        If Vstup.Contains("politician") Then DoplnekSelectors2 += " politican"

        If Vstup.Contains("cafe") Then DoplnekSelectors2 += " café"
        If Vstup.Contains("cafes") Then DoplnekSelectors2 += " cafés"

        If Vstup.Contains("advice") Then DoplnekSelectors2 += " advise"
        If Vstup.Contains("would have") Then DoplnekSelectors2 += " would've"

        If Vstup.Contains("rocket") Then DoplnekSelectors2 += " racket"
        If Vstup.Contains("rockets") Then DoplnekSelectors2 += " rackets"

        If Vstup.Contains("checkup") Then DoplnekSelectors2 += " check up"
        If Vstup.Contains("checkups") Then DoplnekSelectors2 += " check ups"
        If Vstup.Contains("seat belt") Then DoplnekSelectors2 += " seatbelt"
        If Vstup.Contains("seat belts") Then DoplnekSelectors2 += " seatbelts"

        If Vstup.Contains("cancelling") Then DoplnekSelectors2 += " canceling"

        If Vstup.Contains("they are") Then DoplnekSelectors2 += " they're"

        If Vstup.Contains("moustache") Then DoplnekSelectors2 += " mustache"
        If Vstup.Contains("take out") Then DoplnekSelectors2 += " takeout"
        If Vstup.Contains("ways") Then DoplnekSelectors2 += " vase"
        If Vstup.Contains("race") Then DoplnekSelectors2 += " vase"
        If Vstup.Contains("hard working") Then DoplnekSelectors2 += " hardworking"
        If Vstup.Contains("stomach ache") Then DoplnekSelectors2 += " stomachache"

        If Vstup.Contains("grandmother") Then DoplnekSelectors2 += " grandma"
        If Vstup.Contains("co workers") Then DoplnekSelectors2 += " coworkers"
        If Vstup.Contains("co worker") Then DoplnekSelectors2 += " coworker"
        If Vstup.Contains("leveled of") Then DoplnekSelectors2 += " leveled off"
        If Vstup.Contains("leveling of") Then DoplnekSelectors2 += " leveling off"
        If Vstup.Contains("base") Then DoplnekSelectors2 += " vase"
        If Vstup.Contains("okay") Then DoplnekSelectors2 += " ok"

        '-----------------------------------------------------------------------------------------sloupec tvarů s apostrofem
        If Vstup.Contains("i'm") Then DoplnekSelectors2 += " i am"
        If Vstup.Contains("i've") Then DoplnekSelectors2 += " i have"

        ' The specific forms "it's" and "who's" are checked first. Only when neither appears does
        ' any other "'s" add a bare " is", so at most one of these three is added.
        If Vstup.Contains("it's") Then
            DoplnekSelectors2 += " it is"
        ElseIf Vstup.Contains("who's") Then
            DoplnekSelectors2 += " who is"
        Else
            If Vstup.Contains("'s") Then DoplnekSelectors2 += " is"
        End If

        ' The same first-match-wins chain applies here. A generic " not" is added only when none
        ' of the listed contractions is present.
        If Vstup.Contains("aren't") Then
            DoplnekSelectors2 += " are not"
        ElseIf Vstup.Contains("hadn't") Then
            DoplnekSelectors2 += " had not"
        ElseIf Vstup.Contains("hasn't") Then
            DoplnekSelectors2 += " has not"
        ElseIf Vstup.Contains("didn't") Then
            DoplnekSelectors2 += " did not"
        ElseIf Vstup.Contains("you're") Then
            DoplnekSelectors2 += " you are"
        ElseIf Vstup.Contains("weren't") Then
            DoplnekSelectors2 += " were not"
        Else
            If Vstup.Contains("n't") Then DoplnekSelectors2 += " not"
        End If

        If Vstup.Contains("'ll") Then DoplnekSelectors2 += " will"
        If Vstup.Contains("'ve") Then DoplnekSelectors2 += " have"
        If Vstup.Contains("'re") Then DoplnekSelectors2 += " are"

        ' Unlike the word variants, these lines append a whole copy of the current sentence with
        ' the phrase contracted.
        If Vstup.Contains("we will") Then DoplnekSelectors2 += (Replace(Vstup, " we will ", " we'll "))
        If Vstup.Contains("it will") Then DoplnekSelectors2 += (Replace(Vstup, " it will ", " it'll "))
        If Vstup.Contains("it would") Then DoplnekSelectors2 += (Replace(Vstup, " it would ", " it'd "))
        If Vstup.Contains("want") Then DoplnekSelectors2 += (Replace(Vstup, " want ", " won't "))

        ' The original input is appended so that the uncontracted wording remains matchable.
        If Vstup.Contains("there's") Then DoplnekSelectors2 += " " & SlovoPuvodni
        If Vstup.Contains("we'll") Then DoplnekSelectors2 += " " & SlovoPuvodni

        '-----------------------------------------------------------------------------------------ODEsLÁNÍ
        Vstup = System.Text.RegularExpressions.Regex.Replace(Vstup, " {2,}", " ").Trim

        ' Logging happens here, after cleanup, so the box shows exactly the returned text.
        If Ladeni Then
            RichTextBox1.AppendText(Vstup & DoplnekSelectors2 & vbNewLine)
            RichTextBox1.ScrollToCaret()
        End If

        ' The variants start with a space or the original text, so they follow the sentence as
        ' extra words.
        Return Vstup & DoplnekSelectors2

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
