// Stand-in for the helper that registers the program's batch tasks with the Windows task
// scheduler, which can't be had here: it keeps the names of the registered tasks, one a line, in
// TaskScheduler.tasks.txt beside itself.
// Usage: --register-geotask:<name> | --delete-geotask:<name>
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace TaskRegisterHelper
{
    public static class Program
    {
        private const string Register = "--register-geotask:";
        private const string Delete = "--delete-geotask:";

        public static int Main(string[] args)
        {
            var file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TaskScheduler.tasks.txt");
            var tasks = File.Exists(file) ? File.ReadAllLines(file).ToList() : new List<string>();
            var arg = args.FirstOrDefault() ?? string.Empty;
            if (arg.StartsWith(Register))
            {
                var name = arg.Substring(Register.Length);
                if (!tasks.Contains(name)) tasks.Add(name);
            }
            else if (arg.StartsWith(Delete))
            {
                tasks.Remove(arg.Substring(Delete.Length));
            }
            else
            {
                Console.Error.WriteLine("Usage: " + Register + "<name> | " + Delete + "<name>");
                return 1;
            }
            File.WriteAllLines(file, tasks);
            return 0;
        }
    }
}
