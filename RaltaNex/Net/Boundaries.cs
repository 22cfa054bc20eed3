/*
 * Pairs a boundary string with a start and an end position.
 */
namespace RaltaNex.Net
{
	internal struct Boundaries
	{
		public string boundary ;
		public int startPos;
		public int endPos;
	}
}
