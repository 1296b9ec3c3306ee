Imports System.IO
Imports Dll_Infraestructura2026.Util.Extension

Namespace Util.NomFic

  ''' <summary>
  ''' Clase de test
  ''' </summary>
  Public Class UnFicheroFI_Test

    ''' <summary>
    ''' Builds a text report of conversion, cloning, equality, identity and validation checks. Each
    ''' check writes OK or ERROR depending on whether the outcome matches what is expected.
    ''' Exceptions are not caught, so a path rejected by the setters aborts the whole report.
    ''' </summary>
    Public Function Test() As String

      Dim result As String

      Using output = New StringWriter

        Dim original = UnFicheroFI.CreateNew()
        ' The path goes through the string setter's validation, so a rejected path throws here
        ' instead of being reported.
        original.SetNombreCompletoFicheroString = "d:/Uno/Dos/Tres.txt"
        output.WriteLine("Original [{0}]", original.FullName)

        output.WriteLine("Prueba Conversiones Implícitas y Explicitas")
        ' Conversiones Implícitas
        Dim ficheroFI1 As System.IO.FileInfo = New System.IO.FileInfo("d:/Uno/Dos/Cuatro.txt")
        ' The widening conversion calls New(FileInfo), whose property setter stores a fresh
        ' FileInfo built from the given FullName rather than keeping ficheroFI1 itself.
        Dim unFichero1 As UnFicheroFI = ficheroFI1
        output.WriteLine("Conversion de FileInfo [{0}]", unFichero1.FullName)

        ' The string conversion runs SetNombreCompletoFicheroString, so a malformed path throws at
        ' this assignment, while a blank string would give an empty object.
        Dim unFichero2 As UnFicheroFI = "d:/Uno/Dos/Cuatro.txt"
        output.WriteLine("Conversion de String [{0}]", unFichero2.FullName)

        ' Prueba de copiar el objeto [Clone]
        Dim copiado01 = UnFicheroFI.CreateNew()

        output.WriteLine("Iniciando el proceso Copy 01")
        ' Clone builds a separate instance with its own FileInfo, replacing the one created just
        ' above.
        copiado01 = original.Clone()
        output.WriteLine("Copiado01 [{0}]", copiado01.FullName)

        ' The shared Equals compares the two FullName values ignoring case, ordinally.
        If UnFicheroFI.Equals(copiado01, original) Then
          output.WriteLine("[UnFicheroFI] - Copiado01 -  Iguales [True]   - OK ")
        Else
          output.WriteLine("[UnFicheroFI] - Copiado01 -  Iguales [False]  - ERROR")

        End If
        If UtilFicheroFI.Equals(copiado01.NombreFicheroFI, original.NombreFicheroFI) Then
          output.WriteLine("[UtilFichero] - Copiado01 -  Iguales [True]   - OK ")
        Else
          output.WriteLine("[UtilFichero] - Copiado01 -  Iguales [False]  - ERROR")

        End If
        output.WriteLine()
        output.WriteLine("-----------------------------------")

        ' Prueba de copiar el objeto [MemberwiseClone]
        Dim copiado02 = UnFicheroFI.CreateNew()
        output.WriteLine("Iniciando el proceso Copy 02")
        ' The class's public MemberwiseClone makes a shallow copy, so copiado02 shares the
        ' original's FileInfo, validation result and NombreFicheroChanged handlers.
        copiado02 = CType(original.MemberwiseClone(), UnFicheroFI)
        If UnFicheroFI.Equals(copiado02, original) Then
          output.WriteLine("[UnFicheroFI] - Copiado02 -  Iguales [True]   - OK ")
        Else
          output.WriteLine("[UnFicheroFI] - Copiado02 -  Iguales [False]  - ERROR")

        End If
        If UtilFicheroFI.Equals(copiado02.NombreFicheroFI, original.NombreFicheroFI) Then
          output.WriteLine("[UtilFichero] - Copiado02 -  Iguales [True]   - OK ")
        Else
          output.WriteLine("[UtilFichero] - Copiado02 -  Iguales [False]  - ERROR")

        End If
        output.WriteLine()
        ' Resolves to the IEquatable overload, which forwards to the shared Equals.
        If original.Equals(copiado02) Then
          output.WriteLine("original.Equals(copiado02) -  Iguales  [True]   - OK ")
        Else
          output.WriteLine("original.Equals(copiado02) -  Iguales  [False]   - ERROR ")

        End If
        ' The = operator also forwards to the shared Equals, so this checks equal paths, not
        ' identity.
        If original = copiado02 Then
          output.WriteLine("Equals - original = copiado02 - Iguales  [True]   - OK ")
        Else
          output.WriteLine("Equals - original = copiado02 - Iguales  [False]   - ERROR ")

        End If
        output.WriteLine()
        output.WriteLine("-----------------------------------")
        ' Clone always returns a new object, so sharing a reference with the original counts as an
        ' error.
        If copiado01 Is original Then
          output.WriteLine("copiado01 Is original - Tienen la misma referencia - [True]   - ERROR ")
        Else
          output.WriteLine("copiado01 Is original - Tienen la misma referencia - [False]  - OK ")

        End If
        If Object.ReferenceEquals(copiado01, original) Then
          output.WriteLine("ReferenceEquals - copiado01, original - Tienen la misma referencia - [True]   - ERROR ")
        Else
          output.WriteLine("ReferenceEquals - copiado01, original - Tienen la misma referencia -  [False]    - OK ")

        End If
        output.WriteLine()
        If copiado02 Is original Then
          output.WriteLine("copiado02 Is original - Tienen la misma referencia -  [True]   - ERROR ")
        Else
          output.WriteLine("copiado02 Is original - Tienen la misma referencia -  [False]    - OK ")

        End If
        ' Each copy is a separate allocation, so copies with equal paths must still not share a
        ' reference.
        If copiado02 Is copiado01 Then
          output.WriteLine("copiado02 Is copiado01 - Tienen la misma referencia -  [True]   - ERROR ")
        Else
          output.WriteLine("copiado02 Is copiado01 - Tienen la misma referencia -  [False]    - OK ")

        End If

        output.WriteLine()
        output.WriteLine("-----------------------------------")
        ' Replaces the result the string setter stored earlier with the rule's verdict on the
        ' whole object.
        original.Validate()
        output.WriteLine("Valid [{0}] ", original.ResultadoValidacion.IsValid)
        output.WriteLine("{0}", original.ResultadoValidacion.ErrorContent.ToString)

        output.WriteLine("-----------------------------------")
        ' True because a path was set; HasValue only reports whether a FileInfo is held, not
        ' whether the file exists.
        output.WriteLine("HasValue [{0}] ", original.HasValue)


        output.Flush()
        result = output.ToString

      End Using

      Return result

    End Function

  End Class

End Namespace
