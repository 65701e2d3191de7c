/*
 * A morph group ties a root to a set of inflection sets, each holding the surface forms seen with
 * it, plus an optional gloss item. Entries are keyed by InflSet, so adding a set that is already
 * present merges its surface forms into the existing entry. Root, gloss and the entries are
 * serialized to XML. SumMatchCount and SrcCount are not, and the array setter does not rebuild
 * SumMatchCount, so after deserialization it stays 0.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;

namespace Linguistics.Morph
{
    [XmlRoot("morphGroup")]
    public class MorphGroup : Item
    {
        [XmlElement("root")]
        public Root Root;
        [XmlElement("glossItem")]
        public Item GlossItem;
        [XmlIgnore]
        public int SumMatchCount;
        [XmlIgnore]
        public int SrcCount;

        /// <summary>
        /// Holds one entry per distinct InflSet. All reads and writes go through the indexer,
        /// AddMorphGroupInfl and the MorphGroupInfls property.
        /// </summary>
        private Dictionary<InflSet, MorphGroupInfl> morphGroupInfls;

        public MorphGroup()
        {
            morphGroupInfls = new Dictionary<InflSet, MorphGroupInfl>(10);
        }

        /// <summary>
        /// Returns null when the set is absent, rather than throwing.
        /// </summary>
        public MorphGroupInfl this[InflSet inflSet]
        {
            get
            {
                MorphGroupInfl morphGroupInfl;
                morphGroupInfls.TryGetValue(inflSet, out morphGroupInfl);
                return morphGroupInfl;
            }
        }

        public override string ToString()
        {
            return "/" + Root + "/";
        }

        public override string ToSimpleString()
        {
            return Root.ToString();
        }

        /// <summary>
        /// Two groups are equal when their roots match and they hold the same inflection sets.
        /// Surface forms and gloss are not compared. Hashing on the root alone stays consistent
        /// with this.
        /// </summary>
        public override bool Equals(object obj)
        {
            var other = obj as MorphGroup;
            if (other == null)
                return false;

            if (!other.Root.Equals(Root))
                return false;

            if (!(morphGroupInfls.Count == other.morphGroupInfls.Count))
                return false;

            foreach (var mgi in morphGroupInfls.Values)
                if (!other.morphGroupInfls.ContainsKey(mgi.InflSet))
                    return false;

            return true;
        }

        public override int GetHashCode()
        {
            return Root.GetHashCode();
        }

        /// <summary>
        /// The incoming object is stored only when its InflSet is new. Otherwise only its forms are
        /// kept, concatenated without removing duplicates. Either way its MatchCount is added to
        /// SumMatchCount.
        /// </summary>
        public void AddMorphGroupInfl(MorphGroupInfl morphGroupInfl)
        {
            if (morphGroupInfls.ContainsKey(morphGroupInfl.InflSet))
            {
                MorphGroupInfl existingMgi = this[morphGroupInfl.InflSet];
                // The merged array built here replaces the surface forms of the existing entry.
                var surfForms = new string[morphGroupInfl.SurfForms.Length + existingMgi.SurfForms.Length];
                existingMgi.SurfForms.CopyTo(surfForms, 0);
                morphGroupInfl.SurfForms.CopyTo(surfForms, existingMgi.SurfForms.Length);
                var mgi = new MorphGroupInfl();
                mgi.InflSet = morphGroupInfl.InflSet;
                mgi.SurfForms = surfForms;
                existingMgi.SurfForms = surfForms;
            }
            else
            {
                morphGroupInfls.Add(morphGroupInfl.InflSet, morphGroupInfl);
            }
            SumMatchCount += morphGroupInfl.MatchCount;
        }

        [XmlElement("morphGroupInfls")]
        public MorphGroupInfl[] MorphGroupInfls
        {
            // Builds a new array on each call, so callers iterate a snapshot and cannot add
            // entries through it.
            get { return morphGroupInfls.Values.ToArray(); }
            set
            {
                // Replaces all entries. A value holding two entries with an equal InflSet makes
                // Dictionary.Add throw.
                morphGroupInfls.Clear();
                foreach (MorphGroupInfl mgi in value)
                    morphGroupInfls.Add(mgi.InflSet, mgi);
            }
        }
    }

    public class MorphGroupInfl
    {
        public InflSet InflSet;
        public string[] SurfForms;
        [XmlIgnore]
        public int MatchCount;

        /// <summary>
        /// Ignores a form that is already present. Otherwise the form is appended into a new array,
        /// so any array read before the call keeps its old contents.
        /// </summary>
        public void AddSurfaceForm(string surfForm)
        {
            if (Array.IndexOf(SurfForms, surfForm) == -1)
            {
                var surfaceForms = new string[SurfForms.Length + 1];
                SurfForms.CopyTo(surfaceForms, 0);
                surfaceForms[SurfForms.Length] = surfForm;
                SurfForms = surfaceForms;
            }
        }
    }
}
