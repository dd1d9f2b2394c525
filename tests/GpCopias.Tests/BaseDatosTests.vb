''' <summary>
''' Checks FrmConfigurar's database list and quick copy against the server started by the shared
''' Entorno fixture. The list shows GpBusiness00 and GpBusiness01 but not Other. A wrong password
''' leaves the list empty and produces one 18456 message. A quick copy of one checked base writes a
''' .bak with the same bytes as its .mdf.
''' </summary>
<Collection("Programas")>
Public Class BaseDatosTests

    <Fact>
    Public Sub LaListaTieneSoloLasBasesGpBusinessDelServidor()
        Using herramienta As New Herramienta
            ' Other.mdf is also in the data folder, so this exact two-item list shows the
            ' filtering, and Assert.Equal also checks the order.
            Assert.Equal({"GpBusiness00", "GpBusiness01"}, herramienta.Form.olBaseDatos.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub UnaClaveErroneaLlegaAlErrorDeLaHerramientaCon18456()
        Using herramienta As New Herramienta
            herramienta.Form.cClave.Text = "mala"
            Llama(herramienta.Form, "RellenaBasedatos", False)
            Assert.StartsWith("18456-Login failed for user 'sa'.", herramienta.Mensajes.Single())
            Assert.Empty(herramienta.Form.olBaseDatos.Items)
        End Using
    End Sub

    <Fact>
    Public Sub LaCopiaRapidaDeUnaBaseEscribeSuBakConLosBytesDeSuFichero()
        Dim ruta As String = CarpetaTemporal()
        Using herramienta As New Herramienta
            herramienta.Form.cRutaCopia.Text = ruta
            herramienta.Form.olBaseDatos.SetItemChecked(1, True)
            herramienta.Form.BtnCrearCopia.PerformClick()
            Assert.True(Herramienta.Espera(Function() herramienta.Mensajes.Contains("Proceso finalizado correctamente")))
        End Using
        ' Only item 1 is checked, so the CopiaRapida subfolder must hold exactly one file.
        Assert.Equal({"GpBusiness01.bak"}, Directory.GetFiles(Path.Combine(ruta, "CopiaRapida")).Select(Function(f) Path.GetFileName(f)))
        Assert.Equal(File.ReadAllBytes(Path.Combine(Entorno.Datos, "GpBusiness01.mdf")), File.ReadAllBytes(Path.Combine(ruta, "CopiaRapida", "GpBusiness01.bak")))
        Directory.Delete(ruta, True)
    End Sub
End Class
