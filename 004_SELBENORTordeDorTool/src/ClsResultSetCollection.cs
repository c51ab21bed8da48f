/*
 * Keeps the column mappings loaded from configuration and returns the first mapping whose
 * ColumnName equals a given name, or null when none match.
 */
using System;
using System.Collections.Generic;

namespace SELBENOR.TordeDorTool
{
    public class ClsResultSetCollection : List<ClsResultSet>
    {
        private string predicatedSearchByColumnName;

        public ClsResultSet FindByColumnName(string columnName)
        {
            // Stored for the predicate to read, because Find passes only the item being tested.
            predicatedSearchByColumnName = columnName;
            return Find(new Predicate<ClsResultSet>(SearchByColumnName));
        }

        public bool SearchByColumnName(ClsResultSet resultSet)
        {
            if (resultSet.ColumnName == predicatedSearchByColumnName)
                return true;
            return false;
        }
    }
}
