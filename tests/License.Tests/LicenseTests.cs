/*
 * Runs xUnit checks on the License library's public calls and compares the exact strings they
 * return for a valid password, a wrong one, and a required argument left empty.
 */
using License;
using Xunit;

// Each public call stops today at the DLL's expiry check; before it stand the argument and password checks.
public class LicenseTests
{
    const string Expired = "la versión del dll no se encuentra disponible", BadPass = "El dll no se encutra disponible";
    /// <summary>
    /// Builds the eleven positional arguments of ObtenerLic with the password last. Slots 6 to 8
    /// are already empty, so the theory below blanks only other slots.
    /// </summary>
    static string[] Args(string pass) => new[] { "APP", "SERIAL", "KEY", "C1", "J-1", "Company", "", "", "", "58", pass };
    static string Obtener(string[] a) => new Licencia().ObtenerLic(a[0], a[1], a[2], a[3], a[4], a[5], a[6], a[7], a[8], a[9], a[10]);

    [Fact] public void ObtenerLic_StopsAtExpiry() => Assert.Equal(Expired, Obtener(Args(env.ClaveDll)));
    /// <summary>
    /// ValidarLic and ConsultarLic return the same text as ObtenerLic, with a period added.
    /// </summary>
    [Fact] public void ValidarLic_StopsAtExpiry() => Assert.Equal(Expired + ".", new Licencia().ValidarLic("APP", "SERIAL", env.ClaveDll));
    [Fact] public void ConsultarLic_StopsAtExpiry() => Assert.Equal(Expired + ".", new Saint().ConsultarLic("SERIAL", env.ClaveDll));

    [Fact]
    public void MostrarCanal_ReturnsNull()
    {
        Assert.Null(new Distributor().MostrarCanal("C1", env.ClaveDll));
        // MostrarCanal gives null with the right password and with a wrong one alike.
        Assert.Null(new Distributor().MostrarCanal("C1", "wrong"));
    }

    [Fact]
    public void WrongPassword_GivesPasswordMessage()
    {
        Assert.Equal(BadPass, Obtener(Args("wrong")));
        Assert.Equal(BadPass + ".", new Licencia().ValidarLic("APP", "SERIAL", "wrong"));
        Assert.Equal(BadPass + ".", new Saint().ConsultarLic("SERIAL", "wrong"));
    }

    [Theory]
    [InlineData(0, "El codigo de la aplicación no puede envuarse en blanco.")]
    [InlineData(1, "No existe licencia Saint.")]
    [InlineData(2, "No existe key Saint.")]
    [InlineData(4, "No existe rif, campo obligatorio.")]
    [InlineData(5, "No existe razón social, campo obligatorio.")]
    [InlineData(9, "No existe pais asignado, campo obligatorio.")]
    public void ObtenerLic_EmptyArgument(int i, string message)
    {
        var a = Args(env.ClaveDll);
        // Each case blanks one slot of a fresh array and leaves the password valid, so the message
        // returned belongs to that argument alone.
        a[i] = "";
        Assert.Equal(message, Obtener(a));
    }

    [Fact]
    public void ValidarLic_EmptyArgument()
    {
        Assert.Equal("El codigo de la aplicación no puede envuarse en blanco.", new Licencia().ValidarLic("", "SERIAL", env.ClaveDll));
        Assert.Equal("No existe licencia Saint.", new Licencia().ValidarLic("APP", "", env.ClaveDll));
    }
}
