using LinqLayer;
using LinqToQuerystring;
using Nancy;
using System;
using System.Collections.Generic;
using System.Linq;

namespace AlneBex.Client.OData
{
    public class InvalidRequestException : Exception
    {
        public InvalidRequestException(string message) : base(message) { }
    }

    /// <summary>
    /// Applies querystring filters only when the request path names the resource mapped to the
    /// entity type.
    /// </summary>
    public static class QueryExtensions
    {
        private static Dictionary<Type, string> typeMaps;

        static QueryExtensions()
        {
            typeMaps = new Dictionary<Type, string>
            {
                { typeof(valTblWorkCode), "workcodes" },
                { typeof(tblCurrentEvent), "activity" },
                { typeof(tblAltContact), "alternates" },
                { typeof(tblSchedule), "appointments" },
                { typeof(tblCall), "calls" },
                { typeof(tblContact), "contacts" },
                { typeof(tblFamilyInfo), "dependents" },
                { typeof(tblEmployee), "employees" },
                { typeof(tblNote), "notes" },
                { typeof(tblProject), "projects" },
                { typeof(tblTimeCard), "timecards" },
                { typeof(valTblContactType), "contacttypes" },
                { typeof(valTblScheduleColor), "eventtypes" },
                { typeof(valTblLocation), "locationtypes" },
                { typeof(tblToDo), "todos" },
                { typeof(valTblTitle), "titles" },
            };
        }

        public static IQueryable<TEntity> ApplyQuery<TEntity>(
            this IQueryable<TEntity> queryable,
            NancyContext context)
        {
            try
            {
                if (context == null)
                {
                    return queryable;
                }

                if (!typeMaps.ContainsKey(typeof(TEntity)))
                {
                    throw new Exception($"Could not find a type map for the entity {typeof(TEntity).Name}");
                }

                // A substring match, so any path containing the mapped name, such as a longer name
                // with it as a prefix, also gets the query applied.
                if (context.Request.Url.Path.Contains(typeMaps[typeof(TEntity)]))
                {
                    return queryable.LinqToQuerystring(context.Request.Url.Query);
                }

                return queryable;
            }
            catch (Exception)
            {
                throw new InvalidRequestException($"Invalid request. The uri query is not supported");
            }
        }
    }

    public static class ResponseFormatterExtensions
    {
        public static Response AsOData<T>(
            this IResponseFormatter formatter,
            IEnumerable<T> modelItems,
            HttpStatusCode code = HttpStatusCode.OK)
        {
            try
            {
                return Nancy.OData.ODataExtensions.AsOData<T>(formatter, modelItems, code);
            }
            catch (NotImplementedException e)
            {
                // Matches the library's exception message text exactly, so other
                // NotImplementedExceptions are rethrown unchanged.
                if (e.Message == "Atom feeds not implemented")
                {
                    throw new InvalidRequestException("Invalid request, please set your Accept header to `application/json`");
                }
                else
                {
                    throw;
                }
            }
        }
    }
}
