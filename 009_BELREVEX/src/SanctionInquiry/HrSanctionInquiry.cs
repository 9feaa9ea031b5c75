/*
 * Screens people from an HR system against sanction lists and records each run and its matched
 * list entries in a database. Execute drives the whole sequence: it checks that the HR API answers
 * and authorizes, then loads employees and applicants as match items. It then makes sure the
 * tables exist, opens a run row, lets the base session search, logs a summary and archives matched
 * entities. Errors at any step are logged rather than thrown, and the run row is always closed in
 * the finally block. The run number in runTan links the run row, the match processing in CheckItem
 * and the closing update.
 */
namespace SanctionInquiry
{
  using System;
  using System.Collections.Generic;
  using System.Data;
  using System.Globalization;
  using System.Linq;
  using System.Text;
  using BELREVEX.Sanktionslisten.Core.Main.Inquiry;
  using BELREVEX.Sanktionslisten.Core.Main.Inquiry.Results;
  using BELREVEX.Sanktionslisten.Core.Main.SanctionLists;
  using BELREVEX.Sanktionslisten.HR.Plugin.Properties;
  using Belrevex.HR.Core;
  using Belrevex.HR.Core.Models;
  using Belrevex.HR.Core.Models.Employee;
  using Belrevex.HR.Core.Models.Management;
  using LogBridge;
  using SanctionCheck.Applicants;
  using SanctionCheck.Core;
  using SanctionCheck.Employees;

  /// <summary>
  /// A search session whose items are employee and applicant match handlers built from HR data; the
  /// HR connector, the run number and the start date only hold values for the duration of one
  /// Execute call.
  /// </summary>
  class HrSanctionInquiry : SanctionListInquirySession
  {
    #region -> Constructor <-

    /// <summary>
    /// Only stores the collaborators; no connection or database work happens until Execute.
    /// </summary>
    public HrSanctionInquiry(InquiryStartType startType, DBFramework framework, HRApisettings settings, SanctionListInquiry inquiry, TraceLogProvider logger)
      : base(startType, inquiry)
    {
      this.dbFramework = framework;
      this.settings = settings;
      this.logger = logger;
    } // constructor

    #endregion

    #region -> Fields <-

    #region -> Framework <-

    private DBFramework dbFramework;

    private HRApisettings settings;

    private TraceLogProvider logger;

    /// <summary>
    /// Static, so it is shared by every instance in the process: once any session has attempted
    /// table creation, later sessions skip the check.
    /// </summary>
    private static bool tablesInitialized;

    #endregion

    #region -> RunData <-

    /// <summary>
    /// Set by InitializeSearchRun and read by CheckItem and FinalizeSearchRun, so match rows and
    /// the run row carry the same number.
    /// </summary>
    private int runTan;

    #endregion

    #region -> HR <-

    /// <summary>
    /// Created fresh at the start of each Execute from the current settings.
    /// </summary>
    private HRConnector connector;

    #endregion

    #endregion

    #region -> Methods <-

    #region -> Execute <-

    /// <summary>
    /// The order matters: HR access must succeed before items are loaded, and items must exist
    /// before base.Execute searches them. Any exception skips the remaining steps, is logged, and
    /// still lets FinalizeSearchRun run with whatever StartDate and runTan were set by then.
    /// </summary>
    public override void Execute()
    {
      try
      {
        this.logger.Debug(Resources.ARMUegDtyh);
        this.connector = new HRConnector(this.settings);
        this.Connect();
        this.Authorize();
        if (this.settings.WithEmployees)
        {
          this.AddEmployees();
        } // if
        if (this.settings.WithApplicants)
        {
          this.AddApplicants();
        } // if
        // The run row is created only after the HR data is loaded, so a failed connect or
        // authorize still reaches FinalizeSearchRun with runTan still 0, which no run carries.
        this.logger.Debug(Resources.A8Ctotjm5aKRFWgEnrx);
        this.StartDate = DateTime.Now;
        this.InitializeSearchTables();
        this.InitializeSearchRun();
        base.Execute();
        this.Analysis();
        this.logger.Debug(Resources.AVjtpsFQWzEq0QDFI7f);
        this.Archive(this.Inquiry);
      }
      catch (Exception e)
      {
        this.logger.Err(e);
      }
      finally
      {
        this.FinalizeSearchRun();
      } // try
    } // Execute

    #endregion

    #region -> CheckItem <-

    /// <summary>
    /// Every item added by this class is an employee or applicant handler; any other item type
    /// would make the cast below throw.
    /// </summary>
    protected override void CheckItem(InquiryItem item)
    {
      base.CheckItem(item);

      var handler = (SanctionMatchHandlerBase)item;
      var status = handler.Result.Status;
      // Matches take their status from the decisions of earlier runs stored in the database;
      // they are then processed under the current run number.
      if (status == SanctionsListStatus.PossibleMatches)
      {
        handler.UpdateMatchStatusFromHistory(this.dbFramework);
      } // if
      handler.ProcessMatches(this.dbFramework, this.runTan);
    } // CheckItem

    #endregion

    #region -> Connect <-

    /// <summary>
    /// The API time call serves only as a reachability probe; on failure the status code and
    /// message become the exception text that Execute logs.
    /// </summary>
    private void Connect()
    {
      this.logger.Info(Resources.AxQC9Tekf);
      var result = this.connector.GetApiTime();
      if (!result.IsSuccess)
      {
        throw new Exception($"{result.StatusCode}/{result.StatusMessage}");
      }
    } // Connect

    /// <summary>
    /// Runs after Connect; a failed authorization throws and stops loading, so no run row is
    /// written.
    /// </summary>
    private void Authorize()
    {
      this.logger.Info(Resources.AJe7u6TH2f9S + this.settings.User);
      var result = this.connector.Authorization();
      if (!result.IsSuccess)
      {
        throw new Exception($"{result.StatusCode}/{result.StatusMessage}");
      }
    } // Authorize

    #endregion

    #region -> Employees <-

    /// <summary>
    /// A failed employee search is only logged, so the run continues and may still check
    /// applicants. A failed detail fetch skips that one employee.
    /// </summary>
    private void AddEmployees()
    {
      this.logger.Debug(Resources.SearchEmployeesText);
      var result = this.connector.SearchEmployees2();
      if (result.IsSuccess)
      {
        this.logger.Debug(result.Data.Count + Resources.A2FSjNuNtsm50BeBLgS);
        foreach (var listEntry in result.Data)
        {
          // An employee is skipped only when both dates are set and not in the future, e.g. entry
          // last year and exit yesterday. A past exit with no entry date, or one with a future
          // entry date, is still checked.
          if (listEntry.Exit != null && listEntry.Exit <= DateTime.Now)
          {
            if (listEntry.Entry != null && listEntry.Entry <= DateTime.Now)
            {
              this.logger.Debug(Resources.ASCYQ0TGg8slF1Qwnzy + listEntry.Name.Fullname + Resources.AH8F9pI5vNsDws013gc);
              continue;
            }
          }

          var employeeResult = this.connector.GetEmployee(listEntry.AnNr);
          if (employeeResult.IsSuccess)
          {
            // The combined key is overwritten with the configured database key so stored results
            // are tied to this database.
            employeeResult.Data.Key.CombinedKey = this.settings.DatabaseKey;
            this.AddEmployee(employeeResult.Data);
          }
          else
          {
            this.logger.Err(string.Format(Resources.ARNwRgKBt57ZfMDAdn7, listEntry.Name.Fullname, employeeResult.StatusCode, employeeResult.StatusMessage));
          } // if
        } // foreach
      }
      else
      {
        this.logger.Err(string.Format(Resources.A8FAvUJHOcAlo0aIbDT, result.StatusCode, result.StatusMessage));
      } // if
    } // AddEmployees

    /// <summary>
    /// Builds the display matchcode and the searchable name parts. Each part is added only if its
    /// setting allows it and the value is not blank.
    /// </summary>
    private void AddEmployee(Employee employee)
    {
      var item = new EmployeeMatchHandler
      {
        Configuration = this.settings
      };

      // Assembly order: first name, then the name suffix and the last name are appended, then the
      // prefix words are put in front with no separator, and finally the title is put in front
      // with a separator. With every field present the result reads title, separator, prefix words
      // directly followed by the first name, then suffix and last name.
      var matchcode = employee.Person?.Vorname ?? string.Empty;
      if (!string.IsNullOrWhiteSpace(employee.Person?.Namenszusatz))
      {
        matchcode = matchcode + Resources.AEaU1HBVrW1sBqdatr7 + employee.Person.Namenszusatz;
      }
      if (!string.IsNullOrWhiteSpace(employee.Person?.Nachname))
      {
        matchcode = matchcode + Resources.APASwOV4XM6KZuF7dFb + employee.Person.Nachname;
      }
      if (!string.IsNullOrWhiteSpace(employee.Person?.Vorsatzworte))
      {
        matchcode = employee.Person.Vorsatzworte + matchcode;
      }
      if (!string.IsNullOrWhiteSpace(employee.Person?.Titel?.Title))
      {
        matchcode = employee.Person.Titel.Title + Resources.A8j8KlAvJCrNfqpKidL + matchcode;
      }
      item.Matchcode = matchcode;
      // Pre-incremented on each added part, so the parts are numbered 0, 1, 2 without gaps. If the
      // prefix words are blank, for example, the first name becomes part 0.
      var index = -1;

      if (this.settings.AllowAdd(Resources.AfupSHd4VCfqwdp7WS1))
      {
        if (!string.IsNullOrWhiteSpace(employee.Person?.Vorsatzworte))
        {
          item.AddPart(employee.Person?.Vorsatzworte, Resources.AdjAqQ4AKqRPLOFr84i, ++index);
        }
      }
      if (this.settings.AllowAdd(Resources.A39hjFkjut8Y5SDQEuA))
      {
        if (!string.IsNullOrWhiteSpace(employee.Person?.Vorname))
        {
          item.AddPart(employee.Person?.Vorname, Resources.A8RYiEIFDJ9s3j53xhq, ++index);
        }
      }
      if (this.settings.AllowAdd(Resources.APwTjjEDsIxKxRYwPV7))
      {
        if (!string.IsNullOrWhiteSpace(employee.Person?.Namenszusatz))
        {
          item.AddPart(employee.Person?.Namenszusatz, Resources.A8sLj6AvH9b3Eh4Z9Pc, ++index);
        }
      }
      if (this.settings.AllowAdd(Resources.A7YulzyYMxZVvMvA7WW))
      {
        if (!string.IsNullOrWhiteSpace(employee.Person?.Nachname))
        {
          item.AddPart(employee.Person?.Nachname, Resources.ALAb5eBoJo58BnJmuF2, ++index);
        }
      }
      if (this.settings.AllowAdd(Resources.AQs7R2kUhH1MwZZvvyk))
      {
        if (!string.IsNullOrWhiteSpace(employee.Person?.Vorname))
        {
          if (!string.IsNullOrWhiteSpace(employee.Person?.Vorname))
          {
            item.AddPart(employee.Person?.Vorname + Resources.AHheReAl7pP4GTRT0oR + employee.Person?.Nachname, Resources.AQs7R2kUhH1MwZZvvyk, ++index);
          } // if
        }
      }
      // The parts are added before the employee is attached, and the finished item joins Items,
      // which base.Execute searches.
      item.SetEmployee(employee);

      this.Items.Add(item);
    } // AddEmployee

    #endregion

    #region -> Applicant <-

    /// <summary>
    /// Applicants whose German state text matches an entry of the semicolon-separated filter are
    /// left out. If the search itself fails, it is only logged.
    /// </summary>
    private void AddApplicants()
    {
      this.logger.Debug(Resources.A8gXQSTIdt5qDMG7Nma);
      var result = this.connector.SearApplicants();
      if (result.IsSuccess)
      {
        this.logger.Debug(result.Data.Count + Resources.A2FSjNuNtsm50BeBLgS);
        foreach (var applicant in result.Data)
        {
          var skip = false;
          if (!string.IsNullOrWhiteSpace(this.settings.AFilter))
          {
            // Entries are not trimmed, so a filter written as "a; b" holds " b" with a leading
            // space, which matches no state without that space.
            var filters = this.settings.AFilter.Split(';');
            foreach (var state in filters)
            {
              // The comparison lowers both sides, so the case does not matter. The loop keeps
              // going after a match, so duplicate filter entries log the skip more than once.
              if (!string.IsNullOrWhiteSpace(applicant.StateGerman) && applicant.StateGerman.ToLower() == state.ToLower())
              {
                this.logger.Debug(Resources.ACnbd4UP1vNwH9lPMrb + applicant.Name.Fullname + Resources.AijTOuyhtsd3RKs7UiZ + applicant.StateGerman);
                skip = true;
              }
            }
          }
          if (skip)
          {
            continue;
          }
          this.AddApplicant(applicant);
        } // foreach
      }
      else
      {
        this.logger.Err(string.Format(Resources.AGbY1PwYeaqAplhs6X1, result.StatusCode, result.StatusMessage));
      } // if
    } // AddApplicants

    /// <summary>
    /// Uses the same gated, gap-free part numbering as AddEmployee, but the parts come from the
    /// applicant's first, last and full name.
    /// </summary>
    private void AddApplicant(Applicant applicant)
    {
      var item = new ApplicantMatchHandler
      {
        Configuration = this.settings
      };

      var index = -1;

      if (this.settings.AllowAdd(Resources.AWrl6KfaEBfqOSTHo))
      {
        if (!string.IsNullOrWhiteSpace(applicant.Name?.Firstname))
        {
          item.AddPart(applicant.Name?.Firstname, Resources.A3I7YCA3tXbVS7r5Con, ++index);
        }
      }
      if (this.settings.AllowAdd(Resources.A8qWUvygS35WKtw07Nc))
      {
        if (!string.IsNullOrWhiteSpace(applicant.Name?.Lastname))
        {
          item.AddPart(applicant.Name?.Lastname, Resources.AuKUxBh8GGErIuAEORg, ++index);
        }
      }
      if (this.settings.AllowAdd(Resources.ACKt7LprwtRAE0Qkw1S))
      {
        if (!string.IsNullOrWhiteSpace(applicant.Name?.Fullname))
        {
          item.AddPart(applicant.Name?.Fullname, Resources.AEyaueaPlzO6jeEHITd, ++index);
        }
      }

      // The matchcode is the full name as given; it is null when the applicant has no name object.
      item.Matchcode = applicant.Name?.Fullname;

      item.SetApplicant(applicant);

      this.Items.Add(item);
    } // AddApplicant

    #endregion

    #region -> Analysis <-

    /// <summary>
    /// Writes one log entry for the whole run that lists every searched item with its elapsed time,
    /// its status and one line per match. Items with no search request are left out.
    /// </summary>
    private void Analysis()
    {
      var builder = new StringBuilder();
      builder.AppendLine(Resources.AmxkpsSli6KVfnBiraf);
      builder.AppendLine("");
      builder.AppendLine(Resources.A4Y1s36ShGxpkBkHXpg);
      foreach (var item in this.Items)
      {
        if (item.Result.Status != SanctionsListStatus.NoSearchRequest)
        {
          builder.Append(item.Matchcode + Resources.AE4CM6GR8cLhAThmQ5P + item.Result.Elapsed.ToString());
          builder.AppendLine(Resources.APGEKILMaCgbs2Wwb6f + item.Result.Status.ToString());
          foreach (var match in item.Result.Matches)
          {
            builder.AppendLine($"{match.SearchNameField} {match.SearchName} {match.MatchScore} {match.MatchName}");
          }

          builder.AppendLine("");
        }
      }
      builder.AppendLine("");
      this.logger.Info(builder.ToString());
    } // Analysis()

    #endregion

    #region -> Search <-

    /// <summary>
    /// Creates any missing result table from a script stored in the resources under the table's own
    /// name. A failure for one table is logged and the loop goes on to the next table.
    /// </summary>
    private void InitializeSearchTables()
    {
      if (!tablesInitialized)
      {
        this.logger.Debug(Resources.A9FFLJQ1mjUYccqP0cz);
        var tables = new List<string>();
        tables.Add(Resources.A7SmJVg3R17pJQYwC4w);
        tables.Add(Resources.A9t9xe7LpVuZNHlYCFK);
        tables.Add(Resources.AAGAZOCMX88b9NFNs6d);
        tables.Add(Resources.AGzdmViSAQaaCKtYrm8);
        tables.Add(Resources.AVPqkdlI7l7DmYQUuw0);
        tables.Add(Resources.A6JaZBp0k5rdBtLwW0V);

        var culture = System.Globalization.CultureInfo.CurrentCulture;

        foreach (var table in tables)
        {
          if (!DatabaseConnection.TableExists(this.dbFramework, table))
          {
            try
            {
              this.logger.Warn(Resources.AnbGBDHkkuAhiGKUHuS + table + Resources.Ac8FZinyBkKqUtwwz2x);
              // When the script is blank or missing, nothing runs and the table stays absent
              // without an error.
              var script = Resources.ResourceManager.GetString(table, culture);
              if (!string.IsNullOrWhiteSpace(script))
              {
                _ = DatabaseConnection.ExecuteSQL(this.dbFramework, script);
              }
            }
            catch (Exception ex)
            {
              this.logger.Err(ex);
            } // try
          } // if
        } // foreach
      } // if
      // Set even when creation failed, so a missing table is not retried by later sessions in the
      // same process.
      tablesInitialized = true;
    } // InitializeSearchTables

    #endregion

    #region -> SearchRun <-

    /// <summary>
    /// Takes the next run number from the sequence tied to the first table of the list, then
    /// inserts the run row with the source database, the client, the start type and the start time.
    /// </summary>
    private void InitializeSearchRun()
    {
      this.logger.Debug(Resources.AGS13BGExpW);
      this.runTan = DatabaseConnection.GetTan(this.dbFramework, Resources.A7SmJVg3R17pJQYwC4w);

      var sql = Resources.Aw4EoczB9kr8s9ondJo;
      var parameters = new Dictionary<string, object>();
      parameters.Add(Resources.A480Ngwn6chZw9SIM6L, this.runTan);
      parameters.Add(Resources.AWaLoeC11xUcXfWLZIA, this.settings.DatabaseKey);
      parameters.Add(Resources.AwEKazRCB2fMcQQe756, this.settings.Database);
      parameters.Add(Resources.A25DaCORiYwpeD2roFy, this.settings.MandantId);
      parameters.Add(Resources.AHXVvQaGkJkcT8TUD3b, this.settings.Mandant);
      // The start type enum is stored as a short.
      parameters.Add(Resources.A1dKVE58GrnnZ14EPyi, (short)this.StartType);
      parameters.Add(Resources.ALL4Fmgmub8djzRuLWe, this.StartDate);

      _ = DatabaseConnection.ExecuteSQL(this.dbFramework, sql, parameters);
    } // InitializeSearchRun

    /// <summary>
    /// Called from Execute's finally block, so it runs after both success and failure, using the
    /// current runTan and StartDate.
    /// </summary>
    private void FinalizeSearchRun()
    {
      this.logger.Debug(Resources.A9GN1awNCpNHTAGTcga);
      var sql = Resources.Abf4nM76DyM6poEd7Uz;
      var parameters = new Dictionary<string, object>();
      parameters.Add(Resources.A480Ngwn6chZw9SIM6L, this.runTan);
      parameters.Add(Resources.FinalizeDateParameter, this.StartDate);

      _ = DatabaseConnection.ExecuteSQL(this.dbFramework, sql, parameters);
    } // FinalizeSearchRun

    #endregion

    #region -> Result <-

    /// <summary>
    /// Saves a copy of each sanction-list entity that some item matched. An entity is inserted if
    /// it has never been saved, or updated if the list has edited it since the last save.
    /// </summary>
    private void Archive(SanctionListInquiry inquiry)
    {
      // Flattens all lists into pairs of list id and entity, so the entities can be joined by list
      // and main id.
      var entities = inquiry.SanctionLists
        .SelectMany(list => list.Entities.Select(entity => new EntityPair<string, SanctionListEntity>(list.ListId, entity)))
        .ToList();

      // Matches without a list are skipped, and Distinct keeps an entity that several people
      // matched from being handled more than once.
      var matches = this.Items
        .Where(item => item.Result.Matches != null)
        .SelectMany(item => item.Result.Matches.Select(m => new MatchKey<string, string>(m.MainId, m.ListId)))
        .Distinct();

      if (matches == null || !matches.Any())
      {
        return;
      }

      // Both key selectors build the key in list id then main id order, even though the match key
      // stores them the other way round.
      var found = entities.Join(
        matches,
        p => new ListEntityKey<string, string>(p.ListId, p.Entity.MainId),
        m => new ListEntityKey<string, string>(m.ListId, m.MainId),
        (p, m) => p);
      if (found == null)
      {
        return;
      }
      foreach (var pair in found)
      {
        var archived = Belrevex.HR.Core.DatabaseConnection.ExcecuteScalar<DateTime?>(
          this.dbFramework,
          Resources.ASN5lnmbsRcHYGjhtMh,
          new Dictionary<string, object>
          {
            [Resources.ANp2pvyynd3YIkgResQ] = pair.ListId,
            [Resources.A8KzvCppC8YNzMhaxej] = pair.Entity.MainId
          });

        // Example: archived on 1 March and edited on 5 March leads to an update. An archive date
        // equal to or later than the edit date leaves the row untouched.
        if (!archived.HasValue)
        {
          this.ArchiveEntity(pair.Entity, pair.ListId, true);
        }
        else if (archived.Value < pair.Entity.EditDateEffective)
        {
          this.ArchiveEntity(pair.Entity, pair.ListId, false);
        }
      } // foreach
    } // Archive

    /// <summary>
    /// The insert and update statements take the same parameter set; only the SQL text chosen from
    /// isNew differs.
    /// </summary>
    private void ArchiveEntity(SanctionListEntity entity, string listId, bool isNew)
    {
      string sql;
      if (isNew)
      {
        sql = Resources.As5WzJGQ4XBiSfhtTAY;
      }
      else
      {
        sql = Resources.AFluiC05fABU9Ms7ylG;
      }
      var parameters = new Dictionary<string, object>();
      parameters.Add(Resources.AdvlUB8O7j8twQknaM2, listId);
      parameters.Add(Resources.AIUqsLO0nRfXqzeU7bX, entity.MainId);
      parameters.Add(Resources.AhpiuzD3T4rcEva7S2v, entity.EditDateEffective);
      parameters.Add(Resources.A7ZSl9liNyImQ4BVkio, entity.Header.ValidFrom);
      parameters.Add(Resources.A4Uko9lBPe2eROkypEg, entity.Header.ValidTo);
      parameters.Add(Resources.AbPqu33rUoe4aXqE8xU, entity.Header.EntryDate);
      parameters.Add(Resources.A8CyRxAN7ZqwWo7VNE2, entity.Header.SourceType);
      parameters.Add(Resources.AHcfpk9q1HK2PWucw3x, entity.Header.EntityType);
      parameters.Add(Resources.AJhjUhgi08zyr75F954, entity.Header.Source);
      parameters.Add(Resources.AgAy8Xum57hHU12BTPw, entity.Header.Description);
      parameters.Add(Resources.AYxVNsr2agPimdE7wmB, entity.Header.JournalUrl);
      _ = DatabaseConnection.ExecuteSQL(this.dbFramework, sql, parameters);
    } // ArchiveEntity

    #endregion

    #endregion
  }
}
