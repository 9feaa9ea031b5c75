/*
 * Declares an empty class that Applicant uses for gender, marital status and language.
 */
using Belrevex.HR.Core.TenantList;
using Newtonsoft.Json;
using System.Dynamic;

namespace Belrevex.HR.Core.Models.Shared
{
    public class IDTextItem
    {
    }
}
