''' <summary>
''' Checks that FrmConfigurar's default configuration holds 24 fields. They are joined with ';',
''' trailing spaces are trimmed, the text is passed through Desplaza with 5, and a newline ends it.
''' DesEncripta2 must split it back into 24 fields.
''' </summary>
<Collection("Programas")>
Public Class ConfiguracionTests

    <Fact>
    Public Sub PrimerArranqueEscribeLos24CamposPorDefectoCodificados()
        Dim ruta As String = Path.GetTempFileName()
        Using frm As New FrmConfigurar
            PonCampo(frm, "cRutaConfiguracion", ruta)
            frm.CreaFicheroConDatosPorDefecto()

            Dim campos() As String = {"0", ".\GpBusiness", "sa", "SQL_PASSWORD_PLACEHOLDER", "TODAS", Application.StartupPath,
                "23:59", "0", "SSSSSSS", "N", "60", "C:\GPBUSINESS\DATOS", "0", " ", "25", " ", " ", " ", " ", "GpCopias", " ", "0", "0", " "}
            Dim contenido As String = File.ReadAllText(ruta)
            Assert.Equal(Desplaza(String.Join(";", campos).TrimEnd(), 5) & Environment.NewLine, contenido)
            Dim leidos() As String = frm.DesEncripta2(contenido).Split(";"c)
            Assert.Equal(24, leidos.Length)
            ' Only 23 fields are compared because TrimEnd removed the last field's space, so the
            ' 24th comes back empty instead of " ".
            Assert.Equal(campos.Take(23), leidos.Take(23))
        End Using
        File.Delete(ruta)
    End Sub
End Class
