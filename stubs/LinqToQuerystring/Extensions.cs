// Stand-in for LinqToQuerystring (not served here): applies the OData options $filter, $orderby,
// $skip and $top of a query string to an IQueryable. $filter takes comparisons (eq ne gt ge lt
// le) of a property with a literal ('text', numbers, true, false, null), joined by and/or, with
// not and parentheses. Anything else throws.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;
using System.Text.RegularExpressions;

namespace LinqToQuerystring
{
    public static class Extensions
    {
        public static IQueryable<T> LinqToQuerystring<T>(this IQueryable<T> query, string queryString)
        {
            var options = (queryString ?? string.Empty).TrimStart('?')
                .Split(new[] { '&' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(pair => pair.Split(new[] { '=' }, 2))
                .Where(pair => pair[0].StartsWith("$"))
                .ToDictionary(pair => Uri.UnescapeDataString(pair[0]), pair => Uri.UnescapeDataString((pair.Length > 1 ? pair[1] : string.Empty).Replace('+', ' ')));

            foreach (var key in options.Keys.Except(new[] { "$filter", "$orderby", "$skip", "$top" }))
            {
                throw new NotSupportedException($"The query option {key} is not supported.");
            }

            if (options.TryGetValue("$filter", out var filter))
            {
                var item = Expression.Parameter(typeof(T), "x");
                var parser = new FilterParser(filter, item);
                query = query.Where(Expression.Lambda<Func<T, bool>>(parser.Parse(), item));
            }
            if (options.TryGetValue("$orderby", out var orderBy))
            {
                var first = true;
                foreach (var clause in orderBy.Split(','))
                {
                    var parts = clause.Trim().Split(' ');
                    var descending = parts.Length > 1 && parts[1].Equals("desc", StringComparison.OrdinalIgnoreCase);
                    var item = Expression.Parameter(typeof(T), "x");
                    var property = FilterParser.Property(item, parts[0]);
                    var method = (first ? "OrderBy" : "ThenBy") + (descending ? "Descending" : string.Empty);
                    query = (IQueryable<T>)query.Provider.CreateQuery(Expression.Call(typeof(Queryable), method,
                        new[] { typeof(T), property.Type }, query.Expression, Expression.Quote(Expression.Lambda(property, item))));
                    first = false;
                }
            }
            if (options.TryGetValue("$skip", out var skip))
            {
                query = query.Skip(int.Parse(skip, CultureInfo.InvariantCulture));
            }
            if (options.TryGetValue("$top", out var top))
            {
                query = query.Take(int.Parse(top, CultureInfo.InvariantCulture));
            }
            return query;
        }
    }

    internal class FilterParser
    {
        private static readonly Regex Tokenizer = new Regex(@"\s*('(?:[^']|'')*'|\(|\)|[^\s()]+)");
        private static readonly Dictionary<string, ExpressionType> Comparisons = new Dictionary<string, ExpressionType>
        {
            { "eq", ExpressionType.Equal }, { "ne", ExpressionType.NotEqual },
            { "gt", ExpressionType.GreaterThan }, { "ge", ExpressionType.GreaterThanOrEqual },
            { "lt", ExpressionType.LessThan }, { "le", ExpressionType.LessThanOrEqual },
        };

        private readonly List<string> tokens;
        private readonly ParameterExpression item;
        private int position;

        public FilterParser(string filter, ParameterExpression item)
        {
            tokens = Tokenizer.Matches(filter).Cast<Match>().Select(m => m.Groups[1].Value).ToList();
            this.item = item;
        }

        public Expression Parse()
        {
            var result = ParseOr();
            if (position != tokens.Count)
            {
                throw new NotSupportedException($"Unexpected '{tokens[position]}' in $filter.");
            }
            return result;
        }

        public static Expression Property(Expression item, string name)
        {
            var property = item.Type.GetProperty(name, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase)
                ?? throw new NotSupportedException($"{item.Type.Name} has no property {name}.");
            return Expression.Property(item, property);
        }

        private Expression ParseOr()
        {
            var left = ParseAnd();
            while (Accept("or"))
            {
                left = Expression.OrElse(left, ParseAnd());
            }
            return left;
        }

        private Expression ParseAnd()
        {
            var left = ParseUnary();
            while (Accept("and"))
            {
                left = Expression.AndAlso(left, ParseUnary());
            }
            return left;
        }

        private Expression ParseUnary()
        {
            if (Accept("not"))
            {
                return Expression.Not(ParseUnary());
            }
            if (Accept("("))
            {
                var inner = ParseOr();
                Expect(")");
                return inner;
            }
            var property = Property(item, Next());
            var op = Next().ToLowerInvariant();
            if (!Comparisons.TryGetValue(op, out var comparison))
            {
                throw new NotSupportedException($"The operator {op} is not supported.");
            }
            var literal = Literal(Next(), property.Type);
            if (property.Type == typeof(string) && comparison != ExpressionType.Equal && comparison != ExpressionType.NotEqual)
            {
                var compare = Expression.Call(typeof(string).GetMethod(nameof(string.Compare), new[] { typeof(string), typeof(string) }), property, literal);
                return Expression.MakeBinary(comparison, compare, Expression.Constant(0));
            }
            return Expression.MakeBinary(comparison, property, literal);
        }

        private static Expression Literal(string token, Type type)
        {
            if (token == "null")
            {
                return Expression.Constant(null, type);
            }
            var target = Nullable.GetUnderlyingType(type) ?? type;
            object value = token.StartsWith("'")
                ? token.Substring(1, token.Length - 2).Replace("''", "'")
                : token;
            return Expression.Constant(target == typeof(string) ? value : Convert.ChangeType(value, target, CultureInfo.InvariantCulture), type);
        }

        private bool Accept(string token)
        {
            if (position < tokens.Count && tokens[position].Equals(token, StringComparison.OrdinalIgnoreCase))
            {
                position++;
                return true;
            }
            return false;
        }

        private void Expect(string token)
        {
            if (!Accept(token))
            {
                throw new NotSupportedException($"'{token}' expected in $filter.");
            }
        }

        private string Next()
        {
            if (position >= tokens.Count)
            {
                throw new NotSupportedException("The $filter ends too soon.");
            }
            return tokens[position++];
        }
    }
}
