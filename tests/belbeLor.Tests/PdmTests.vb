Imports System.IO
Imports belbeLor
Imports Xunit

''' <summary>
''' Vault locations come from process-wide environment variables pointing at a temp folder. These
''' settings stay set after a test ends.
''' </summary>
Public Class PdmTests
    Implements IDisposable

    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "belbeLorPdm_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mVault As String = Path.Combine(mFolder, "vault")

    Public Sub New()
        Directory.CreateDirectory(mVault)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(mFolder, True)
        Catch ex As Exception
        End Try
    End Sub

    <Fact>
    Public Sub EnterpriseVaultChecksInAndGetsAFile()
        Dim part As String = Path.Combine(mVault, "Library", "R0805.sldprt")
        Directory.CreateDirectory(Path.GetDirectoryName(part))
        File.WriteAllText(part, "first")

        ' With no vault view on this machine there is nothing to log in to.
        Environment.SetEnvironmentVariable("EDM_VAULT_VIEWS", Nothing)
        ' With EDM_VAULT_VIEWS unset, Connect returns False.
        Assert.False(New clsEnterprisePDMAPI().Connect("tester", "", "Parts"))

        ' The value takes the form view name, "=", folder. It maps the view "Parts" to the temp
        ' vault, which GetVaultRoot then returns.
        Environment.SetEnvironmentVariable("EDM_VAULT_VIEWS", "Parts=" & mVault)
        Dim pdm As IPdm = New clsEnterprisePDMAPI()
        Assert.True(pdm.Connect("tester", "", "Parts"))
        Assert.Equal(mVault, pdm.GetVaultRoot())
        Assert.False(pdm.ExistsInPDM(part))

        ' A file of the vault's folder is added and checked in; one outside the vault is not.
        Assert.True(pdm.CheckIn(part, False, False))
        Assert.True(pdm.ExistsInPDM(part))
        Dim outside As String = Path.Combine(mFolder, "outside.sldprt")
        File.WriteAllText(outside, "x")
        Assert.False(pdm.CheckIn(outside, False, False))
        ' Checked in, the file is no longer checked out to this user.
        Assert.False(pdm.CheckIn(part, False, False))

        ' Once the working copy is deleted, GetFile restores the checked-in content, "first".
        File.Delete(part)
        Assert.True(pdm.GetFile(part, Path.GetDirectoryName(part)))
        Assert.Equal("first", File.ReadAllText(part))
    End Sub

    <Fact>
    Public Sub WorkgroupVaultGetsAFileByName()
        ' The value takes the form server name, "=", folder.
        Environment.SetEnvironmentVariable("PDMW_VAULTS", "pdmserver=" & mVault)
        Directory.CreateDirectory(Path.Combine(mVault, "Project1"))
        File.WriteAllText(Path.Combine(mVault, "Project1", "C0603.sldprt"), "cap")
        Dim dest As String = Path.Combine(mFolder, "out")
        Directory.CreateDirectory(dest)

        Dim pdm As New clsPDMWAPI()
        Assert.True(pdm.Connect("tester", "", "pdmserver"))
        ' The file is found by its name alone; the "elsewhere" folder in the path plays no part.
        Assert.True(pdm.ExistsInPDM(Path.Combine("elsewhere", "C0603.sldprt")))
        Assert.False(pdm.ExistsInPDM("R0805.sldprt"))
        ' Only documents in the Project1 folder of the vault are listed.
        Assert.Equal({"C0603.sldprt"}, pdm.GetAllDocNames("Project1"))
        Assert.True(pdm.GetFile("C0603.sldprt", dest))
        Assert.Equal("cap", File.ReadAllText(Path.Combine(dest, "C0603.sldprt")))
    End Sub

End Class
