/*
 * Reads slash-style command-line switches into a table, checks that host, port, email, password
 * and user code are all present, then passes them to a TorleNor client and prints what its
 * KillFaxResponse returns. A parse failure prints its message and returns, while a missing switch
 * also prints the usage text; errors thrown by the client call are printed rather than rethrown.
 */
using System;
using System.Collections;
using System.Text.RegularExpressions;
using TorleNor;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace TestKillFax
{
	[StandardModule()]
	sealed class killFax
	{
		/// <summary>
		/// Filled once by Main from GetStartupArgs, keyed by switch name without the slash;
		/// Hashtable compares string keys case-sensitively, so "p" (port) and "P" (password) are
		/// separate entries.
		/// </summary>
		private static Hashtable nvc;

		[System.STAThread()]
		public static void Main()
		{
			string emailAddress;
			string password;
			string userCode;
			string HOST;

			try {
				nvc = GetStartupArgs();
			}
			catch (Exception E) {
				Console.WriteLine( E.Message );
				return;
			}

			if (nvc.ContainsKey("h")) {
				 HOST = Conversions.ToString(nvc["h"]);
			} else {
				Console.WriteLine();
				Console.WriteLine( "/h:<Host> required field");
				Console.WriteLine();
				showOptions();
				return;
			}
			string PORT;
			if (nvc.ContainsKey("p")) {
				PORT = Conversions.ToString(nvc["p"]);
			} else {
				Console.WriteLine();
				Console.WriteLine( "/p:<Port> required field");
				Console.WriteLine();
				showOptions();
				return;
			}
			if (nvc.ContainsKey("e")) {
				emailAddress = Conversions.ToString(nvc["e"]);
			} else {
				Console.WriteLine();
				Console.WriteLine( "/e:<EmailAddress> required field");
				Console.WriteLine();
				showOptions();
				return;
			}
			if (nvc.ContainsKey("P")) {
				password = Conversions.ToString(nvc["P"]);
			} else {
				Console.WriteLine();
				Console.WriteLine( "/P:<Password> required field");
				Console.WriteLine();
				showOptions();
				return;
			}
			if (nvc.ContainsKey("u")) {
				userCode = Conversions.ToString(nvc["u"]);
			} else {
				Console.WriteLine();
				Console.WriteLine( "/u:<UserCode> required field");
				Console.WriteLine();
				showOptions();
				return;
			}

			TorleNor.TorleNor miviro = new TorleNor.TorleNor();
			miviro.Host = HOST;
			// This conversion runs before the try block, so a non-numeric /p value ends Main with
			// an exception instead of a printed message.
			miviro.Port = Conversions.ToInteger(PORT);
			miviro.Password = password;
			miviro.emailAddress = emailAddress;

			try {
				string killFaxResponse = miviro.KillFaxResponse( userCode );
				Console.WriteLine( "KillFax Response : " + killFaxResponse );
			}
			catch (Exception e) {
				Console.WriteLine( e.Message );
			}
		}

		private static void showOptions()
		{
			Console.WriteLine( "Usage : KillFax /h:<HOST> /p:<PORT> /e:<EmailAddress> /P:<Password> /u:<UserCode> " );
			Console.WriteLine( "" );
			Console.WriteLine( "/h: Host Address REQUIRED" );
			Console.WriteLine( "/p: Port Address REQUIRED" );
			Console.WriteLine( "/e: EmailAddress REQUIRED" );
			Console.WriteLine( "/P: Password REQUIRED" );
			Console.WriteLine( "/u: UserCode REQUIRED");
		}

		/// <summary>
		/// Parses the startup arguments, and returns a hashTable containing all the args in a name/value format
		/// </summary>
		/// <returns>Hashtable</returns>
		/// <remarks>Arguments are indicated with a "/" followed by the name (e.g. "/foo"). The value of the argument is specified after a ":" (e.g. "/foo:id")
		/// </remarks>
	
		private static Hashtable GetStartupArgs()
		{
			Hashtable cmdLine = new Hashtable();
			// The name is the word characters after the slash, and the value is everything after
			// the first colon; "/p:25" gives name "p" and value "25", while "/x" or "/x:" gives an
			// empty value.
			Regex rxParams = new Regex("^/(?<name>\\w+)(?:\\:(?<value>.+)$|\\:$|$)", RegexOptions.Compiled);

			string[] args = Environment.GetCommandLineArgs();

			// Starts at 1 because element 0 of GetCommandLineArgs is the program itself.
			for (int I = 1; I <= args.Length - 1; I++) {
				//skip ahead and look at the commandline parameters
				Match m = rxParams.Match(args[I]);
				if (m.Success) {
					// Hashtable.Add throws on a repeated key, so giving the same switch twice
					// fails parsing and Main prints the error.
					cmdLine.Add(m.Groups["name"].ToString(), m.Groups["value"].ToString());
				}
				else {
					//this indicates that there's a handle exception...
					throw new Exception("Invalid parameter:" + args[I]);
				}
			}

			return cmdLine;
		}
	}
}
