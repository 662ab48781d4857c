' Stand-in for System.Speech.Synthesis (Windows only): the members DuoBooster calls, speaking through Debian's espeak-ng.
' Each espeak-ng variant is offered as an English voice named "eSpeak <Variant> English".
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Diagnostics
Imports System.Linq

Namespace System.Speech.Synthesis

    Public Enum VoiceGender
        NotSet
        Male
        Female
        Neutral
    End Enum

    Public Class VoiceInfo
        Public ReadOnly Property Name As String
        Public ReadOnly Property Gender As VoiceGender
        Friend ReadOnly Property VariantFile As String

        Friend Sub New(name As String, gender As VoiceGender, variantFile As String)
            Me.Name = name
            Me.Gender = gender
            Me.VariantFile = variantFile
        End Sub
    End Class

    Public Class InstalledVoice
        Public ReadOnly Property VoiceInfo As VoiceInfo

        Friend Sub New(info As VoiceInfo)
            VoiceInfo = info
        End Sub
    End Class

    Public Class SpeechSynthesizer
        Private Shared voices As List(Of InstalledVoice)
        ''' <summary>
        ''' Out-of-range values are accepted here and only clamped when speech starts. The real
        ''' class throws ArgumentOutOfRangeException for Volume outside 0..100 and Rate outside
        ''' -10..10.
        ''' </summary>
        Public Property Volume As Integer = 100
        Public Property Rate As Integer = 0
        ''' <summary>
        ''' This property is settable here, unlike the real class, where Voice is read-only and
        ''' changes only through SelectVoice.
        ''' </summary>
        Public Property Voice As VoiceInfo

        Public Sub New()
            If GetInstalledVoices().Count > 0 Then Voice = voices(0).VoiceInfo
        End Sub

        ' Reads the variant list of espeak-ng: "Pty Language Age/Gender VoiceName File ...".
        Public Function GetInstalledVoices() As ReadOnlyCollection(Of InstalledVoice)
            If voices Is Nothing Then
                voices = New List(Of InstalledVoice)
                Try
                    For Each line As String In Run("--voices=variant", True).Split(ControlChars.Lf)
                        Dim parts = line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                        If parts.Length >= 5 AndAlso parts(1) = "variant" Then
                            Dim gender = If(parts(2).EndsWith("F"), VoiceGender.Female, VoiceGender.Male)
                            Dim name = "eSpeak " & parts(3).Replace("_", "-") & " English"
                            voices.Add(New InstalledVoice(New VoiceInfo(name, gender, parts(4).Substring(parts(4).IndexOf("/"c) + 1))))
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
            Return voices.AsReadOnly()
        End Function

        Public Sub SelectVoice(name As String)
            Dim found = GetInstalledVoices().FirstOrDefault(Function(v) v.VoiceInfo.Name = name)
            If found Is Nothing Then Throw New ArgumentException("Cannot set voice. No matching voice is installed or the voice was disabled.")
            Voice = found.VoiceInfo
        End Sub

        Public Sub Speak(text As String)
            Run(Arguments(text), True)
        End Sub

        ''' <summary>
        ''' This returns nothing in this stub, while the real SpeakAsync returns a Prompt.
        ''' </summary>
        Public Sub SpeakAsync(text As String)
            Run(Arguments(text), False)
        End Sub

        ' Rate -10..10 maps onto 80..370 words a minute around espeak-ng's 175; Volume 0..100 onto amplitude 0..200.
        Private Function Arguments(text As String) As String
            Dim voiceName = "en-us" & If(Voice Is Nothing, "", "+" & Voice.VariantFile)
            Dim r = Math.Max(-10, Math.Min(10, Rate))
            Dim speed = CInt(175 + r * If(r < 0, 9.5, 19.5))
            Return "-v " & voiceName & " -s " & speed & " -a " & Math.Max(0, Math.Min(100, Volume)) * 2 & " -- """ & text.Replace("""", "'") & """"
        End Function

        Private Shared Function Run(arguments As String, wait As Boolean) As String
            Dim info As New ProcessStartInfo("espeak-ng", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
            Dim proces = Process.Start(info)
            If Not wait Then Return ""
            Dim output = proces.StandardOutput.ReadToEnd()
            proces.WaitForExit()
            Return output
        End Function
    End Class

End Namespace
