/*
 * Aligns three lists at once by dynamic programming, as a scored three-way longest common
 * subsequence. Find stores the lists and the caller's similarity function in fields, GetLCSTable
 * fills a score table and a table of move flags, and GetMatches walks the flags back from the far
 * corner. Each result tuple holds an index into each list, or -1 where that list has no item in
 * that step. GetMatches reads the tables GetLCSTable leaves, so they must run in that order.
 */
using System;
using System.Collections.Generic;

namespace PublishingAssistant
{
    /// <summary>
    /// Aligns the items of three lists by similarity
    /// </summary>
    /// <typeparam name="T">type of the items being aligned</typeparam>
    public class TripleExactMatcher<T>
    {
        // delegate function giving the similarity between two items
        public delegate double Similarity(T x, T y);

        public const double limit = 52734375D;
        private List<T> listX;
        private List<T> listY;
        private List<T> listZ;
        private Similarity similarity; // this is the function passed to Find that provides similarity between items
        private double[,,] table; // best score so far from the corresponding start points in listX, listY, listZ
        /// <summary>
        /// Bit flags naming which lists advanced to reach a cell: 1 for X, 2 for Y and 4 for Z, so
        /// 3, 5 and 6 are pair matches, 7 is a triple and 0 marks only the origin.
        /// </summary>
        private int[,,] table2; // this is a flag for which path was followed to get here
        private List<Tuple<int, int, int>> result; // the paired up Tuple of matching entries from listX, listY, and listZ

        /// <summary>
        /// Each call overwrites the stored lists, function, tables and result before returning the
        /// new result list; three empty lists give an empty result.
        /// </summary>
        public List<Tuple<int, int, int>> Find(List<T> listA, List<T> listB, List<T> listC, Similarity similarity)
        {
            this.listX = listA;
            this.listY = listB;
            this.listZ = listC;
            this.similarity = similarity;
            result = new List<Tuple<int, int, int>>();

            GetLCSTable();

            GetMatches();

            return result;
        }

        private void GetLCSTable()
        {
            // One extra slot on each axis holds the empty-prefix cells, so table[i,j,k] scores the
            // first i, j and k items.
            table = new double[listX.Count + 1, listY.Count + 1, listZ.Count + 1];
            table2 = new int[listX.Count + 1, listY.Count + 1, listZ.Count + 1];

            // Pairwise similarities and penalties for mismatch
            double[,] xySimilarity = new double[listX.Count, listY.Count];
            double[,] xzSimilarity = new double[listX.Count, listZ.Count];
            double[,] yzSimilarity = new double[listY.Count, listZ.Count];
            // Each pair's similarity is computed once, nX*nY + nX*nZ + nY*nZ calls in all, so the
            // scoring loops below only read arrays.
            for (int iX = 0; iX < listX.Count; iX++)
            {
                for (int iY = 0; iY < listY.Count; iY++)
                {
                    xySimilarity[iX, iY] = similarity(listX[iX], listY[iY]);
                }
                for (int iZ = 0; iZ < listZ.Count; iZ++)
                {
                    xzSimilarity[iX, iZ] = similarity(listX[iX], listZ[iZ]);
                }
            }
            for (int iY = 0; iY < listY.Count; iY++)
            {
                for (int iZ = 0; iZ < listZ.Count; iZ++)
                {
                    yzSimilarity[iY, iZ] = similarity(listY[iY], listZ[iZ]);
                }
            }

            // Cells are filled in increasing index order, so every predecessor a candidate reads
            // is already final.
            for (int iX = 0; iX < table.GetLength(0); iX++)
            {
                for (int iY = 0; iY < table.GetLength(1); iY++)
                {
                    for (int iZ = 0; iZ < table.GetLength(2); iZ++)
                    {
                        double solution = double.MinValue;
                        double trial;
                        int tableValue2 = 0;

                        if (iX > 0)
                        {
                            // Leaving one item unmatched costs 1 point.
                            trial = table[iX - 1, iY, iZ] - 1.0;
                            solution = trial;
                            tableValue2 = 1;
                        }
                        if (iY > 0)
                        {
                            trial = table[iX, iY - 1, iZ] - 1.0;
                            // Strict comparison keeps the earlier candidate on ties, in the order
                            // X, Y, Z, XY, XZ, YZ, XYZ.
                            if (trial > solution)
                            {
                                solution = trial;
                                tableValue2 = 2;
                            }
                        }
                        if (iZ > 0)
                        {
                            trial = table[iX, iY, iZ - 1] - 1.0;
                            if (trial > solution)
                            {
                                solution = trial;
                                tableValue2 = 4;
                            }
                        }
                        if (iX > 0 && iY > 0)
                        {
                            // A pair match adds 4*(s-0.5): s=1 gives +2, s=0.5 gives 0 and s=0
                            // gives -2, the same as skipping both items, and the tie goes to the
                            // skip.
                            trial = table[iX - 1, iY - 1, iZ] + 4.0 * (xySimilarity[iX - 1, iY - 1] - 0.5);
                            if (trial > solution)
                            {
                                solution = trial;
                                tableValue2 = 3;
                            }
                        }
                        if (iX > 0 && iZ > 0)
                        {
                            trial = table[iX - 1, iY, iZ - 1] + 4.0 * (xzSimilarity[iX - 1, iZ - 1] - 0.5);
                            if (trial > solution)
                            {
                                solution = trial;
                                tableValue2 = 5;
                            }
                        }
                        if (iY > 0 && iZ > 0)
                        {
                            trial = table[iX, iY - 1, iZ - 1] + 4.0 * (yzSimilarity[iY - 1, iZ - 1] - 0.5);
                            if (trial > solution)
                            {
                                solution = trial;
                                tableValue2 = 6;
                            }
                        }
                        if (iX > 0 && iY > 0 && iZ > 0)
                        {
                            // A triple adds 3*(sum of the three similarities - 1). With one item
                            // per list and all similarities 1, the triple scores 0+6=6, beating a
                            // skip of X (table[0,1,1]=2 from a YZ pair, minus 1, gives 1), so the
                            // result is the single tuple (0,0,0).
                            trial = table[iX - 1, iY - 1, iZ - 1] + 3.0 * (xySimilarity[iX - 1, iY - 1] + yzSimilarity[iY - 1, iZ - 1] + xzSimilarity[iX - 1, iZ - 1] - 1.0);
                            if (trial > solution)
                            {
                                solution = trial;
                                tableValue2 = 7;
                            }
                        }

                        // Only the origin cell has no candidate; it gets 0 instead of keeping
                        // double.MinValue.
                        if (tableValue2 == 0)
                        {
                            solution = 0.0;
                        }

                        table[iX, iY, iZ] = solution;
                        table2[iX, iY, iZ] = tableValue2;
                    }
                }
            }
        }

        private void GetMatches()
        {
            // The walk starts at the full-length corner; every cell but the origin has a nonzero
            // flag, so each step lowers at least one index and the loop ends at (0,0,0).
            int iX = listX.Count;
            int iY = listY.Count;
            int iZ = listZ.Count;

            while (iX > 0 || iY > 0 || iZ > 0)
            {
                int iXres = -1;
                int iYres = -1;
                int iZres = -1;

                int tableValue2 = table2[iX, iY, iZ];
                if ((tableValue2 & 0x01) == 0x01)
                {
                    // The lowered index is both the new position and the matched item's index in
                    // listX.
                    iXres = iX = iX - 1;
                }
                if ((tableValue2 & 0x02) == 0x02)
                {
                    iYres = iY = iY - 1;
                }
                if ((tableValue2 & 0x04) == 0x04)
                {
                    iZres = iZ = iZ - 1;
                }

                // Inserting at the front turns the backward walk into forward order.
                result.Insert(0, new Tuple<int, int, int>(iXres, iYres, iZres));
            }
        }
    }
}
