/*
 * Reads slash-prefixed command-line switches into a hashtable and insists on five of them, then
 * configures a TorleNor client and prints the fields of its queryFax response. GetStartupArgs does
 * the parsing and throws on any argument it can't match; Main reports that and exits. The required
 * switches are checked in a fixed order. The first one missing prints its own message plus the
 * usage text from showOptions, then returns. Any exception from the query itself is printed rather
 * than rethrown.
 */
using System.Collections;

using Microsoft.VisualBasic.CompilerServices;

using TorleNor;
using System;

namespace TestQueryFax
{
    internal static class QueryFax
    {
        /// <summary>
        /// Switch names mapped to their values, filled once by GetStartupArgs at the start of Main.
        /// </summary>
        private static Hashtable nvc;

        [System.STAThreadAttribute()]
        public static void Main()
        {
            TorleNor.TorleNor miviroService;
            string emailAddress, Host, Port, Password, UserCode;

            // Also catches the ArgumentException that Hashtable.Add raises when a switch is given
            // twice, e.g. "/h:a /h:b".
            try
            {
                nvc = GetStartupArgs();
            }
            catch (Exception ex)
            {
                System.Console.WriteLine(ex.Message);
                return;
            }

            // Only presence is checked, so "/h" or "/h:" passes with an empty host string.
            if (nvc.ContainsKey("h"))
            {
                Host = Conversions.ToString(nvc["h"]);
            }
            else
            {
                System.Console.WriteLine();
                System.Console.WriteLine("/h:<Host> required field");
                System.Console.WriteLine();
                showOptions();
                return;
            }

            if (nvc.ContainsKey("p"))
            {
                Port = Conversions.ToString(nvc["p"]);
            }
            else
            {
                System.Console.WriteLine();
                System.Console.WriteLine("/p:<Port> required field");
                System.Console.WriteLine();
                showOptions();
                return;
            }

            if (nvc.ContainsKey("e"))
            {
                emailAddress = Conversions.ToString(nvc["e"]);
            }
            else
            {
                System.Console.WriteLine();
                System.Console.WriteLine("/e:<EmailAddress> required field");
                System.Console.WriteLine();
                showOptions();
                return;
            }

            // The default Hashtable comparer is case-sensitive, so "P" (password) and "p" (port)
            // are separate keys.
            if (nvc.ContainsKey("P"))
            {
                Password = Conversions.ToString(nvc["P"]);
            }
            else
            {
                System.Console.WriteLine();
                System.Console.WriteLine("/P:<Password> required field");
                System.Console.WriteLine();
                showOptions();
                return;
            }

            if (nvc.ContainsKey("u"))
            {
                UserCode = Conversions.ToString(nvc["u"]);
            }
            else
            {
                System.Console.WriteLine();
                System.Console.WriteLine("/u:<UserCode> required field");
                System.Console.WriteLine();
                showOptions();
                return;
            }


            miviroService = new TorleNor.TorleNor();
            miviroService.Host = Host;
            // Port arrives as text and is converted here; this line sits outside both try blocks.
            miviroService.Port = Conversions.ToInteger(Port);
            miviroService.Password = Password;
            miviroService.emailAddress = emailAddress;

            try
            {
                TorleNor.QueryFaxResponse queryFaxResponse = miviroService.queryFax(UserCode);
                // The email address and user code are echoed from the command line, not read from
                // the response.
                System.Console.WriteLine("QueryFax Response EmailAddress : " + emailAddress);
                System.Console.WriteLine("QueryFax Response Destination : " + queryFaxResponse.destination);
                System.Console.WriteLine("QueryFax Response Account Code : " + queryFaxResponse.accountCode);
                System.Console.WriteLine("QueryFax Response User Code : " + UserCode);
                System.Console.WriteLine("QueryFax Response Status : " + queryFaxResponse.status);
                System.Console.WriteLine("QueryFax Response Failure Reason : " + queryFaxResponse.failureReason);
                System.Console.WriteLine("QueryFax Response PagesSent : " + queryFaxResponse.pagesSent);
                System.Console.WriteLine("QueryFax Response Attempt Number : " + queryFaxResponse.attemptNumber);
                System.Console.WriteLine("QueryFax Response CSI : " + queryFaxResponse.CSI);
                System.Console.WriteLine("QueryFax Response Last Delivery Date : " + Conversions.ToString(queryFaxResponse.lastDeliveryDate));
                System.Console.WriteLine("QueryFax Response Transaction ID : " + queryFaxResponse.transactionId);
            }
            catch (Exception ex)
            {
                System.Console.WriteLine(ex.Message);
            }
        }

        /// <summary>
        /// Lists all five switches as required, matching the checks in Main.
        /// </summary>
        private static void showOptions()
        {
            System.Console.WriteLine("Usage : QueryFax /h:<HOST> /p:<PORT> /e:<EmailAddress> /P:<Password> /u:<UserCode> [options]");
            System.Console.WriteLine("");
            System.Console.WriteLine("/h: Host Address REQUIRED");
            System.Console.WriteLine("/p: Port Address REQUIRED");
            System.Console.WriteLine("/e: EmailAddress REQUIRED");
            System.Console.WriteLine("/P: Password REQUIRED");
            System.Console.WriteLine("/u: UserCode REQUIRED");
        }

        /// <summary>
        /// Builds the switch table from the process arguments; any argument that doesn't fit the
        /// pattern aborts the whole parse with an exception.
        /// </summary>
        private static System.Collections.Hashtable GetStartupArgs()
        {
            System.Text.RegularExpressions.Regex r;
            System.Text.RegularExpressions.Match m;
            string[] args;
            System.Collections.Hashtable ht = new System.Collections.Hashtable();


            // Accepts "/name:value", "/name:" and "/name". In the last two the value group doesn't
            // match, so its ToString gives an empty string. The name must be word characters only,
            // so "/host-name:x" fails.
            r = new System.Text.RegularExpressions.Regex("^/(?<name>\\w+)(?:\\:(?<value>.+)$|\\:$|$)", System.Text.RegularExpressions.RegexOptions.Compiled);

            args = System.Environment.GetCommandLineArgs();
            // Starts at 1 because element 0 of GetCommandLineArgs is the program itself.
            for (int i = 1; i <= args.Length - 1; ++i)
            {
                m = r.Match(args[i]);
                if (m.Success)
                {
                    ht.Add(m.Groups["name"].ToString(), m.Groups["value"].ToString());
                }
                else
                {
                    // Thrown for anything not starting with "/", such as a bare "example.com".
                    throw new Exception("Invalid parameter:" + args[i]);
                }
            }
            return ht;
        }
    }
}
