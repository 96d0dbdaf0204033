/*
 * Reads "/name:value" switches from the command line into a hashtable, checks that the required
 * ones are present, fills defaults for the optional ones and passes them all to TorleNor.sendFax.
 * Each failure (malformed switch, missing field, send error) prints a message and returns. On
 * success it prints the returned transaction ID and the user code.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Text.RegularExpressions;
using Microsoft.VisualBasic.CompilerServices;

namespace TestSendFax
{
	[StandardModule]
	internal static class SendFax
	{
		/// <summary>
		/// Set once by Main from GetStartupArgs and read only there. Keys are case-sensitive, so
		/// "p" (port) and "P" (password) are separate entries.
		/// </summary>
		private static Hashtable nvc;

		[STAThread]
		public static void Main()
		{
			try
			{
				// A malformed or repeated switch throws here, and the program ends after printing
				// its message.
				nvc = GetStartupArgs();
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.Message);
				return;
			}

			string host;
			if (nvc.ContainsKey("h"))
			{
				host = (string)nvc["h"];
			}
			else
			{
				Console.WriteLine();
				Console.WriteLine("/h:<Host> required field");
				Console.WriteLine();
				showOptions();
				return;
			}

			string port;
			if (nvc.ContainsKey("p"))
			{
				port = (string)nvc["p"];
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
				emailAddress = (string)nvc["e"];
			}
			else
			{
				Console.WriteLine();
				Console.WriteLine("/e:<EmailAddress> required field");
				Console.WriteLine();
				showOptions();
				return;
			}

			string password;
			if (nvc.ContainsKey("P"))
			{
				password = (string)nvc["P"];
			}
			else
			{
				Console.WriteLine();
				Console.WriteLine("/P:<Password> required field");
				Console.WriteLine();
				showOptions();
				return;
			}

			string destination;
			if (nvc.ContainsKey("d"))
			{
				destination = (string)nvc["d"];
			}
			else
			{
				Console.WriteLine();
				Console.WriteLine("/d:<Destination> required field");
				Console.WriteLine();
				showOptions();
				return;
			}

			string accountCode;
			if (nvc.ContainsKey("A"))
			{
				accountCode = (string)nvc["A"];
			}
			else
			{
				accountCode = "";
			}

			string userCode;
			if (nvc.ContainsKey("u"))
			{
				userCode = (string)nvc["u"];
			}
			else
			{
				// Produces "UC" plus 18 characters: 8 for the date, "T", 6 for the time and 3 for
				// the milliseconds, giving 20 characters in all. It is printed after sending so
				// the user can match it to the fax.
				userCode = "UC" + DateTime.Now.ToString("yyyyMMddTHHmmssfff");
			}

			string TSI;
			if (nvc.ContainsKey("t"))
			{
				TSI = (string)nvc["t"];
			}
			else
			{
				// When no TSI is given, the sender email address is used instead.
				TSI = emailAddress;
			}

			string ADAddress;
			if (nvc.ContainsKey("a"))
			{
				ADAddress = (string)nvc["a"];
			}
			else
			{
				ADAddress = emailAddress;
			}

			// These two values are fixed and no switch changes them.
			string deliveryNoticeType = "ALL";
			string faxResolution = "Normal";

			string toStr;
			if (nvc.ContainsKey("T"))
			{
				toStr = (string)nvc["T"];
			}
			else
			{
				toStr = "Test Fax";
			}

			// The From string is always the sender email address.
			string frStr = emailAddress;

			List<FileInfo> attachments;
			if (nvc.ContainsKey("f"))
			{
				attachments = getAttachments((string)nvc["f"]);
			}
			else
			{
				// Unlike the other required fields, a missing file list does not print the usage
				// text.
				Console.WriteLine();
				Console.WriteLine("/f:<filepath> Must have at least one file to fax.");
				Console.WriteLine();
				return;
			}

			TorleNor.TorleNor torleNor = new TorleNor.TorleNor();

			torleNor.Host = host;
			// Port is parsed with Visual Basic conversion rules before the try block below.
			torleNor.Port = Conversions.ToInteger(port);
			torleNor.Password = password;
			torleNor.emailAddress = emailAddress;

			try
			{
				string responseString = torleNor.sendFax(destination, accountCode, userCode, TSI, ADAddress, deliveryNoticeType, faxResolution, toStr, frStr, attachments);
				Console.WriteLine("SendFax Response Transaction ID: " + responseString);
				Console.WriteLine("User Code: " + userCode);
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.Message);
			}
		}

		/// <summary>
		/// Attachments keep the order in which they appear in the semicolon-separated list.
		/// </summary>
		private static List<FileInfo> getAttachments(string filesstring)
		{
			// Each segment becomes a FileInfo without checking that it exists. Empty segments, as
			// from a trailing ';', are skipped.
			string[] sPath = filesstring.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
			List<FileInfo> attachments = new List<FileInfo>();

			for (int i = 0; i <= sPath.Length - 1; i++)
			{
				attachments.Add(new FileInfo(sPath[i]));
			}

			return attachments;
		}

		private static void showOptions()
		{
			Console.WriteLine("Usage : SendFax /h:<HOST> /p:<PORT> /e:<EmailAddress> /P:<Password> /d:<Destination number> /f:<filepath> <options>");
			Console.WriteLine("");
			Console.WriteLine("-h Host Address REQUIRED");
			Console.WriteLine("-p Port Address REQUIRED");
			Console.WriteLine("-e EmailAddress REQUIRED");
			Console.WriteLine("-P Password REQUIRED");
			Console.WriteLine("-d Destination Fax Number REQUIRED");
			Console.WriteLine("-t TSI The Optional Fax Server Identification String");
			Console.WriteLine("-a Aldernative delivery email address");
			Console.WriteLine("-T To String value");
			Console.WriteLine("-A Account Code");
			Console.WriteLine("-f semi-colon delimited list of file attachements.  -fc:\\\\myfiles\\\\faxout.doc;c:\\\\myfiles\\\\faxout.txt  REQUIRED");
			Console.WriteLine("-s Turn on secured mode and use the supplied keystore. -s/usr/home/mykeys.keystore");
		}

		/// <summary>
		/// Builds a table of switch names to values, or throws on the first argument that does not
		/// match.
		/// </summary>
		private static Hashtable GetStartupArgs()
		{
			//
			// Table to store key/value pairs
			//
			Hashtable arguments = new Hashtable();
			//
			// Query string Regex parser
			//
			Regex queryStringParser = new Regex("^/(?<name>\\w+)(?:\\:(?<value>.+)$|\\:$|$)", RegexOptions.Compiled);

			//
			// Get the arguments
			//
			string[] args = Environment.GetCommandLineArgs();
			// Starts at 1 because element 0 of GetCommandLineArgs is the program itself.
			for (int i = 1; i <= args.Length - 1; i++)
			{
				//
				// Parse Key Value
				//
				Match match = queryStringParser.Match(args[i]);
				//
				// Throw error for invalid format
				//
				if (match.Success)
				{
					// Hashtable.Add throws if the same switch name appears twice. An unmatched
					// value group converts to an empty string.
					arguments.Add(match.Groups["name"].ToString(), match.Groups["value"].ToString());
				}
				else
				{
					throw new Exception("Invalid parameter:" + args[i]);
				}
			}

			return arguments;
		}
	}
}
