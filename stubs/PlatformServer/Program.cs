// Stand-in for the web platform's REST server: starts it from the settings and runs until stopped.
using System;
using System.Collections.Generic;
using System.Threading;

namespace PlatformServer
{
    /// <summary>
    /// Settings (environment): CW_PLATFORM_PORT, the port on 127.0.0.1; CW_PLATFORM_USER and
    /// CW_PLATFORM_TICKET, the user who may sign in and the sign-in cookie value that proves it.
    /// Each argument "name:ticket" adds another user.
    /// </summary>
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (!int.TryParse(Environment.GetEnvironmentVariable("CW_PLATFORM_PORT"), out int port))
            {
                Console.Error.WriteLine("CW_PLATFORM_PORT is not set");
                return 1;
            }
            var users = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            var user = Environment.GetEnvironmentVariable("CW_PLATFORM_USER");
            if (!string.IsNullOrEmpty(user))
                users[user] = Environment.GetEnvironmentVariable("CW_PLATFORM_TICKET") ?? "";
            foreach (var arg in args)
            {
                int colon = arg.IndexOf(':');
                if (colon > 0)
                    users[arg.Substring(0, colon)] = arg.Substring(colon + 1);
            }
            if (users.Count == 0)
            {
                Console.Error.WriteLine("no user: set CW_PLATFORM_USER and CW_PLATFORM_TICKET");
                return 1;
            }

            var stop = new ManualResetEvent(false);
            Console.CancelKeyPress += (s, e) => { e.Cancel = true; stop.Set(); };
            using (var server = new PlatformServer(port, users))
            {
                server.Start();
                Console.WriteLine($"space: {server.SpaceUrl}  passport: {server.PassportUrl}");
                stop.WaitOne();
            }
            return 0;
        }
    }
}
