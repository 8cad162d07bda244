using System;
using License;

// Calls each public call of the License DLL with the right and a wrong DLL password.
class Program
{
    static void Main()
    {
        foreach (var pass in new[] { "<DLL_PASSWORD>", "wrong" })
        {
            Console.WriteLine("DLL password " + pass + ":");
            Console.WriteLine(" ObtenerLic: " + new Licencia().ObtenerLic("APP", "SERIAL", "KEY", "C1", "J-1", "Company", "", "", "", "58", pass));
            Console.WriteLine(" ValidarLic: " + new Licencia().ValidarLic("APP", "SERIAL", pass));
            Console.WriteLine(" ConsultarLic: " + new Saint().ConsultarLic("SERIAL", pass));
            Console.WriteLine(" MostrarCanal: " + (new Distributor().MostrarCanal("C1", pass)?.ToString() ?? "Nothing"));
        }
    }
}
