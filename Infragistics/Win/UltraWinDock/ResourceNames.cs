/*
 * One constant gives the base name of the strings resource.
 */
using System;

internal class ResourceNames {
	public const System.String BaseName = "Infragistics.Win.UltraWinDock.strings";
}
