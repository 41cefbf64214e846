/*
 * Typed collection of Year objects over CollectionBase, filled one year at a time or with a fixed
 * range; matching is by reference.
 */
using System;
using System.Collections;

namespace BusinessLayer
{
    /// <summary>
    /// Summary description for YearManager.
    /// </summary>
    public class YearManager : CollectionBase
    {
        #region <<Methods>>
        public YearManager()
        {
        }

        public bool Contains(Year item)
        {
            return (List.Contains(item));
        }

        public int IndexOf(Year item)
        {
            return (List.IndexOf(item));
        }

        public void CopyTo(Year[] array, int index)
        {
            List.CopyTo(array, index);
        }

        public Year this[int index]
        {
            get { return (Year)List[index]; }
            set { List[index] = value; }
        }

        public int Add(int  year)
        {
            // Returns the index of the new entry.
            Year yy = new Year();
            yy.YearValue = year;
            return (List.Add(yy));
        }

        /// <summary>
        /// Adds 1991 through 2025, 35 entries, since the loop stops before 2026. It appends, so a
        /// second call duplicates them.
        /// </summary>
        public void AddAll()
        {
            int year = 1991;
            do
            {
            Year md = new Year();
            md.YearValue = year;
            List.Add(md);
            year++;
            } while(year <2026);

        }
        
        public void Remove(Year item)
        {
            List.Remove(item);
        }
        #endregion
    }
}
