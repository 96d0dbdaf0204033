/*
 * Reads switches of the form /name:value from the command line into a shared table, checks that
 * six required switches are present, then passes their values to a TorleNor object and prints what
 * its resendFaxResponse call returns. Main forwards to main, which first fills nvc through
 * GetStartupArgs and only then reads it, so that order must hold. A missing switch prints its name
 * and the usage text from showOptions and ends the run before any resend call is made. A malformed
 * argument or a failed resend prints only the exception message.
 */
using System;
using System.Collections;
using TorleNor;
using System.Text.RegularExpressions;

namespace TestResendFax
{
    [Microsoft.VisualBasic.CompilerServices.StandardModule]
    internal static class ResendFax
    {
        /// <summary>
        /// Keys are switch names and values are the text after the colon, filled once at the start
        /// of main. Hashtable keys compare case-sensitively here, so "p" (port) and "P" (password)
        /// are separate entries.
        /// </summary>
        static Hashtable nvc;

        [STAThread()]
        private static void Main()
        {
            main();
        }

        [STAThread()]
        public static void main()
        {
            try
            {
                // Parse errors and repeated switches both end up here: a repeated name makes
                // Hashtable.Add throw, so "/h:a /h:b" prints that exception's message and stops
                // the run.
                nvc = GetStartupArgs();
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return;
            }

            string Host;
            // Each required switch is checked in turn, and the first missing one ends the run, so
            // other missing switches are not reported in the same run.
            if (nvc.ContainsKey("h"))
            {
                Host = nvc["h"].ToString();
            }
            else
            {
                Console.WriteLine();
                Console.WriteLine("/h:<Host> required field");
                Console.WriteLine();
                showOptions();
                return;
            }

            string Port;
            if (nvc.ContainsKey("p"))
            {
                Port = nvc["p"].ToString();
            }
            else
            {
                Console.WriteLine();
                Console.WriteLine("/p:<Port> required field");
                Console.WriteLine();
                showOptions();
                return;
            }

            string emailAddress;
            if (nvc.ContainsKey("e"))
            {
                emailAddress = nvc["e"].ToString();
            }
            else
            {
                Console.WriteLine();
                Console.WriteLine("/e:<EmailAddress> required field");
                Console.WriteLine();
                showOptions();
                return;
            }

            string Password;
            if (nvc.ContainsKey("P"))
            {
                Password = nvc["P"].ToString();
            }
            else
            {
                Console.WriteLine();
                Console.WriteLine("/P:<Password> required field");
                Console.WriteLine();
                showOptions();
                return;
            }

            string UserCode;
            if (nvc.ContainsKey("u"))
            {
                UserCode = nvc["u"].ToString();
            }
            else
            {
                Console.WriteLine();
                Console.WriteLine("/u:<UserCode> required field");
                Console.WriteLine();
                showOptions();
                return;
            }

            string Destination;
            if (nvc.ContainsKey("d"))
            {
                Destination = nvc["d"].ToString();
            }
            else
            {
                Console.WriteLine();
                Console.WriteLine("/d:<Destination> required field");
                Console.WriteLine();
                showOptions();
                return;
            }

            TorleNor.TorleNor resendFax = new TorleNor.TorleNor();

            resendFax.Host = Host;
            // The port text is converted to an integer here, so "/p:8080" sets Port to 8080.
            resendFax.Port = Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(Port);
            resendFax.Password = Password;
            resendFax.emailAddress = emailAddress;

            try {

               // Any exception from the resend call is caught below, and only its message is
               // printed.
               string ret = resendFax.resendFaxResponse(UserCode, Destination);
               Console.WriteLine("ResendFax Response : " + ret );

            } catch( Exception ex ){
               Console.WriteLine(ex.Message);

            }

        }

        private static void showOptions()
        {
            Console.WriteLine("Usage : ResendFax /h:<HOST> /p:<PORT> /e:<EmailAddress> /P:<Password> /u:<UserCode> /d:<Destination>");
            Console.WriteLine("");
            Console.WriteLine("/h: Host Address REQUIRED");
            Console.WriteLine("/p: Port Address REQUIRED");
            Console.WriteLine("/e: EmailAddress REQUIRED");
            Console.WriteLine("/P: Password REQUIRED");
            Console.WriteLine("/u: UserCode REQUIRED");
            Console.WriteLine("/d: Destination Fax Number REQUIRED");
        }

        private static Hashtable GetStartupArgs()
        {

            // The name is one or more word characters after a leading slash, and the value is
            // everything after the first colon to the end. "/d:a:b" gives name d and value "a:b";
            // "/e:" and "/e" both give an empty value.
            Regex r = new Regex((@"^/(?<name>\w+)(?:\:(?<value>.+)$|\:$|$)"), RegexOptions.Compiled);
            string[] args = Environment.GetCommandLineArgs();
            Hashtable ht = new Hashtable();

            // Index 0 of GetCommandLineArgs is the program itself, so scanning starts at 1.
            for (int i = 1; i <= args.Length - 1; i++)
            {
                Match m = r.Match(args[i]);

                if ((m.Success))
                {
                    ht.Add(m.Groups["name"].ToString(), m.Groups["value"].ToString());
                }
                else
                {
                    // Any argument without a leading slash, such as "h:x", stops parsing, and main
                    // prints this message.
                    throw new Exception(("Invalid parameter:" + args[i]));
                }
            }
            return ht;
        }

    }
}
