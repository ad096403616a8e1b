// Stand-in for the SMS/MMS/voice messaging gateway that 003_LorleDor talks to: the accounts,
// credit, messages sent and replies waiting, and the v2 protocol's commands (see Program.cs).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace SmsGateway
{
    internal class Account
    {
        public string User, Password, Email, Contact, Name;
        public int Credit;
        public List<Waiting> Waiting = new List<Waiting>();

        /// <summary>Lines "user|password|credit|email|contact|name"; '#' starts a comment.</summary>
        public static List<Account> Load(string file)
        {
            List<Account> accounts = new List<Account>();
            foreach (string line in File.ReadAllLines(file))
            {
                if (line.Trim().Length == 0 || line.TrimStart().StartsWith("#")) continue;
                string[] f = line.Split('|');
                accounts.Add(new Account
                {
                    User = f[0].Trim(), Password = f[1].Trim(), Credit = int.Parse(f[2].Trim()),
                    Email = f.Length > 3 ? f[3].Trim() : "", Contact = f.Length > 4 ? f[4].Trim() : "", Name = f.Length > 5 ? f[5].Trim() : ""
                });
            }
            return accounts;
        }
    }

    /// <summary>
    /// A message the gateway took: the client's ID, the number's digits, its kind (S, V, M) and,
    /// when recurring, its schedule ("type param1 param2").
    /// </summary>
    internal class Sent
    {
        public Account Account;
        public int Id;
        public string Number, Kind, Text, Schedule, Delay, Duration;
        public DateTime Time;
    }

    /// <summary>A reply or delivery report waiting for the account to check and confirm.</summary>
    internal class Waiting
    {
        public int Id;
        public string Status;   // P, D or F for a delivery report; null for a reply
        public string Sender, Text;
        public DateTime Time;
        public bool SentToClient;

        public string Line()
        {
            int age = (int)DateTime.Now.Subtract(Time).TotalHours;
            return Status != null ? string.Format("{0} {1} {2}", Id, Status, age)
                                  : string.Format("{0} {1} {2} {3}", Id, Sender, age, Text);
        }
    }

    internal class Gateway
    {
        private readonly List<Account> _accounts;
        private readonly List<Sent> _sent = new List<Sent>();

        public Gateway(List<Account> accounts)
        {
            _accounts = accounts;
        }

        public int AccountCount { get { return _accounts.Count; } }

        public string Handle(string body)
        {
            string[] lines = body.Replace("\r", "").Split('\n');
            if (lines[0].Trim() != "m4u") return Reply(9999, "Unrecognised request");

            Dictionary<string, string> fields = new Dictionary<string, string>();
            List<string> messages = null;
            string command = null;
            for (int i = 1; i < lines.Length && lines[i] != "."; i++)
            {
                string line = lines[i];
                if (line == "MESSAGES")
                {
                    command = command ?? line;
                    messages = new List<string>();
                    for (i++; i < lines.Length && lines[i] != "."; i++) messages.Add(lines[i]);
                    break;
                }
                int eq = line.IndexOf('=');
                if (eq > 0 && line.Substring(0, eq).All(char.IsUpper)) fields[line.Substring(0, eq)] = line.Substring(eq + 1);
                else if (line.Length > 0) command = line;
            }

            string user = fields.ContainsKey("USER") ? fields["USER"].TrimEnd('#') : "";
            Account account = _accounts.Find(a => a.User == user);
            if (account == null || !fields.ContainsKey("PASSWORD") || fields["PASSWORD"] != account.Password)
                return Reply(3000, "Invalid user name or password");
            Console.WriteLine("  {0}: {1}", user, command ?? "(no command)");

            if (command != null && command.StartsWith("NEWPASSWORD"))
            {
                string password = command.Length > 12 ? command.Substring(12).Trim() : "";
                if (password.Length < 6) return Reply(1006, "The new password must have at least 6 characters");
                account.Password = password;
                return Reply(100, "OK password changed");
            }
            if (command == "CHECKREPLY2.0")
            {
                StringBuilder data = new StringBuilder();
                foreach (Waiting w in account.Waiting)
                {
                    w.SentToClient = true;
                    data.Append(w.Line()).Append('\n');
                }
                return Reply(150, account.Waiting.Count + " replies waiting", data.ToString());
            }
            if (command == "CONFIRM_RECEIVED")
            {
                int confirmed = account.Waiting.RemoveAll(w => w.SentToClient);
                return Reply(100, "OK " + confirmed + " confirmed");
            }
            if (fields.ContainsKey("EMAIL") || fields.ContainsKey("CONTACT") || fields.ContainsKey("NAME"))
            {
                if (fields.ContainsKey("EMAIL")) account.Email = fields["EMAIL"];
                if (fields.ContainsKey("CONTACT")) account.Contact = fields["CONTACT"];
                if (fields.ContainsKey("NAME")) account.Name = fields["NAME"];
                Console.WriteLine("  details now: {0} | {1} | {2}", account.Email, account.Contact, account.Name);
                return Reply(100, "OK details updated");
            }
            if (messages != null) return Send(account, messages);
            return Reply(9999, "Unrecognised command " + command);
        }

        /// <summary>
        /// Takes a whole batch or none of it. A line is "ID number delay validity report text" or,
        /// recurring, "TYPE ID number delay duration param1 param2 report text"; "V" or "M" before
        /// the number marks voice or MMS. Each message costs one credit per 160 characters.
        /// </summary>
        private string Send(Account account, List<string> lines)
        {
            List<Sent> batch = new List<Sent>();
            List<bool> reports = new List<bool>();
            int cost = 0;
            foreach (string line in lines)
            {
                if (line.Trim().Length == 0) continue;
                bool recurring = line.Length > 2 && char.IsLetter(line[0]) && char.IsLetter(line[1]) && line[2] == ' ';
                string[] f = line.Split(new[] { ' ' }, recurring ? 9 : 6);
                int n = 0;
                string schedule = recurring && f.Length > 6 ? f[n++] + " " + f[5] + " " + f[6] : null;
                Sent sent = new Sent { Account = account, Schedule = schedule, Time = DateTime.Now, Delay = f.Length > n + 2 ? f[n + 2] : "0", Duration = recurring && f.Length > 4 ? f[4] : null };
                if (f.Length <= n + 1 || !int.TryParse(f[n], out sent.Id)) return Reply(9999, "Unrecognised message line: " + line);
                string number = f[n + 1];
                sent.Kind = number.StartsWith("V") ? "V" : number.StartsWith("M") ? "M" : "S";
                sent.Number = sent.Kind == "S" ? number : number.Substring(1);
                sent.Text = f.Length == (recurring ? 9 : 6) ? f[f.Length - 1] : "";
                if (sent.Number.Length < 8 || sent.Number.Length > 15 || !sent.Number.All(char.IsDigit))
                    return Reply(1002, string.Format("Invalid phone number {0} in message {1}", number, sent.Id));
                if (sent.Text.Trim().Length == 0)
                    return Reply(1003, string.Format("Empty message text in message {0}", sent.Id));
                cost += (sent.Text.Length + 159) / 160;
                batch.Add(sent);
                int report = recurring ? 7 : 4;
                reports.Add(f.Length > report && f[report] == "1");
            }
            if (cost > account.Credit)
                return Reply(3002, string.Format("Insufficient credit: the batch needs {0}, {1} remaining", cost, account.Credit));

            account.Credit -= cost;
            for (int i = 0; i < batch.Count; i++)
            {
                Sent sent = batch[i];
                _sent.Add(sent);
                Console.WriteLine("  sent {0} {1} to {2}{3} after {4} s{5}: {6}", sent.Kind, sent.Id, sent.Number, sent.Schedule == null ? "" : " (" + sent.Schedule + ")", sent.Delay, sent.Duration == null ? "" : " for " + sent.Duration + " s", sent.Text);
                if (reports[i])
                    account.Waiting.Add(new Waiting { Id = sent.Id, Status = sent.Schedule == null ? "D" : "P", Time = DateTime.Now });
            }
            return Reply(100, string.Format("OK {0} credits remaining", account.Credit));
        }

        /// <summary>
        /// Puts in a reply from a number, answering the last message sent to it; returns the
        /// gateway's answer, or null when no message was sent to that number.
        /// </summary>
        public string PutReply(string number, string text)
        {
            string digits = new string(number.Where(char.IsDigit).ToArray());
            Sent last = _sent.LastOrDefault(s => s.Number == digits);
            if (last == null || digits.Length == 0) return null;
            last.Account.Waiting.Add(new Waiting { Id = last.Id, Sender = "+" + digits, Text = text.Replace("\r", " ").Replace("\n", " "), Time = DateTime.Now });
            return Reply(100, string.Format("OK reply from +{0} to message {1} waiting for {2}", digits, last.Id, last.Account.User));
        }

        private static string Reply(int code, string text, string data = "")
        {
            return string.Format("{0} {1}\n{2}.\n", code, text, data);
        }
    }
}
