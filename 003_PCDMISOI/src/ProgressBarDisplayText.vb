''' <summary>
''' What ProgressBarWithCaption writes over its bar: the percentage reached, or its CustomText.
''' </summary>
Public Enum ProgressBarDisplayText
    Percentage
    CustomText
End Enum
