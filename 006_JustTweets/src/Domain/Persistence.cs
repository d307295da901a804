/*
 * Stores the column list in a UTF-8 text file in the user's app-data folder, one column per line.
 * Load returns an empty array when the file is absent.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.Windows;

namespace JustTweets.Domain {
	public class Persistence {

		private readonly string storageFileName;

		public Persistence() {
			storageFileName = Path.Combine(System.Windows.Forms.Application.UserAppDataPath, "columns.configuration");
		}

		public void Save(IEnumerable<Tuple<int, string>> columns) {
			
			var content = GetFileContent(columns);
			WriteFileContent(content);
		}

		private string GetFileContent(IEnumerable<Tuple<int, string>> columns) {
			// Each line is the type number followed directly by the header, so (0, "@beldalio") is
			// written as "0@beldalio".
			var sb = columns.Aggregate(new StringBuilder(), (sb_, c) => sb_.AppendLine("" + c.Item1 + c.Item2));
			return sb.ToString();
		}

		private void WriteFileContent(string content) {
			File.WriteAllText(storageFileName, content, Encoding.UTF8);
		}

		public IEnumerable<Tuple<int, string>> Load() {

			if (File.Exists(storageFileName))
				return LoadFromExistingFile();
			else
				return LoadEmptyList();
		}

		private IEnumerable<Tuple<int, string>> LoadEmptyList() {
			return new Tuple<int, string>[0];
		}

		private IEnumerable<Tuple<int, string>> LoadFromExistingFile() {
			var lines = File.ReadAllLines(storageFileName, Encoding.UTF8);

			// The first character is read as the type and the rest as the identifier, so only
			// one-digit types round-trip. Parsing is lazy, so a blank or malformed line throws
			// while the caller enumerates the result.
			return lines.Select(l => Tuple.Create(int.Parse(l.Substring(0, 1)), l.Substring(1)));
		}
	}
}
