Partial Class TextBlocks
End Class
