// Stand-in for the old IronPython hosting API (IronPython.Hosting.PythonEngine and its error
// exceptions) that the program's PythonUtilities calls. The work is handed on to the served
// IronPython package (Python.CreateEngine, ScriptScope).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using IronPython.Runtime.Exceptions;
using Microsoft.Scripting;
using Microsoft.Scripting.Hosting;

namespace IronPython.Hosting
{
	/// <summary>A Python engine with one module scope; Globals are that scope's variables.</summary>
	public class PythonEngine
	{
		private readonly ScriptEngine engine = Python.CreateEngine();
		private readonly ScriptScope scope;

		public PythonEngine()
		{
			scope = engine.CreateScope();
			Globals = new ScopeVariables(scope);
		}

		public IDictionary<string, object> Globals { get; }

		/// <summary>Runs a script file in the engine's scope.</summary>
		public void ExecuteFile(string path)
		{
			try
			{
				engine.ExecuteFile(path, scope);
			}
			catch (SyntaxErrorException e)
			{
				throw new PythonSyntaxErrorException(e.Message, e);
			}
			catch (ImportException e)
			{
				throw new PythonImportErrorException(e.Message, e);
			}
		}

		/// <summary>Evaluates an expression in the engine's scope and gives its value.</summary>
		public object Evaluate(string expression) => engine.Execute(expression, scope);

		private class ScopeVariables : IDictionary<string, object>
		{
			private readonly ScriptScope scope;

			public ScopeVariables(ScriptScope scope) => this.scope = scope;

			public object this[string key]
			{
				get => TryGetValue(key, out var value) ? value : throw new KeyNotFoundException(key);
				set => scope.SetVariable(key, value);
			}

			public ICollection<string> Keys => scope.GetVariableNames().ToList();
			public ICollection<object> Values => Keys.Select(k => this[k]).ToList();
			public int Count => Keys.Count;
			public bool IsReadOnly => false;

			public void Add(string key, object value)
			{
				if (ContainsKey(key))
					throw new ArgumentException("An item with the same key has already been added: " + key);
				scope.SetVariable(key, value);
			}

			public void Add(KeyValuePair<string, object> item) => Add(item.Key, item.Value);
			public void Clear()
			{
				foreach (var key in Keys)
					scope.RemoveVariable(key);
			}
			public bool Contains(KeyValuePair<string, object> item) => TryGetValue(item.Key, out var value) && Equals(value, item.Value);
			public bool ContainsKey(string key) => scope.ContainsVariable(key);
			public void CopyTo(KeyValuePair<string, object>[] array, int arrayIndex) => this.ToList().CopyTo(array, arrayIndex);
			public bool Remove(string key) => scope.RemoveVariable(key);
			public bool Remove(KeyValuePair<string, object> item) => Contains(item) && Remove(item.Key);
			public bool TryGetValue(string key, out object value) => scope.TryGetVariable(key, out value);
			public IEnumerator<KeyValuePair<string, object>> GetEnumerator() =>
				Keys.Select(k => new KeyValuePair<string, object>(k, this[k])).ToList().GetEnumerator();
			IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
		}
	}
}

namespace IronPython.Runtime.Exceptions
{
	/// <summary>A script that does not parse.</summary>
	public class PythonSyntaxErrorException : Exception
	{
		public PythonSyntaxErrorException(string message, Exception inner) : base(message, inner) { }
	}

	/// <summary>A script whose import fails.</summary>
	public class PythonImportErrorException : Exception
	{
		public PythonImportErrorException(string message, Exception inner) : base(message, inner) { }
	}
}
