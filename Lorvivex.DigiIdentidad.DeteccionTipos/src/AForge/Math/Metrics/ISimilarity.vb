Namespace AForge.Math.Metrics
	''' <summary>
	''' Similarity measure interface.
	''' </summary>
	Public Interface ISimilarity
		''' <summary>
		''' Calculate similarity score of two vectors.
		''' </summary>
		''' 
		''' <param name="p">First vector.</param>
		''' <param name="q">Second vector.</param>
		''' 
		''' <returns>Similarity score.</returns>
		''' 
		Function GetSimilarityScore(p As Integer(), q As Integer()) As Double
	End Interface
End Namespace
