Namespace Enums
''' <summary>
''' The internal code of "red" with number "10" is not allowed as valid palletes value
''' </summary>
''' <remarks></remarks>
Public Enum Palettes

    'Shows the differences to the average image of the Zavg histogram
    BRIGHTNESS = 0

    'Shows the image in a fine, gold and blue appearance
    FINE = 1

    'Shows the image in a red, yellow
    FIRE = 2

    'Shows the image in grayscale palette
    GRAYSCALE = 3


    ''' <summary>
    ''' The values run 0 to 18 without gaps and follow alphabetical order of the names, so inserting
    ''' a palette by name shifts every later value and any stored palette number.
    ''' </summary>
    GREYRAI2 = 4


    GREYRAI3 = 5
    GREYRAI4 = 6
    'Shows the image in a mid-red and yellow
    HOTIRON = 7
    HOTIRON2 = 8
    HOTMETAL = 9

    ''' <summary>
    ''' MEDICAL1 holds 10, the value the summary above names as not allowed as a palette value.
    ''' </summary>
    MEDICAL1 = 10
    MIKROSCAN = 11
    'Shows the image in a red and blue
    PRISM2 = 12

    'Shows mid-blue for low temperatures to light-blue for medium temperatures to yellow for the highest temperatures
    RAIN = 13

    'Shows the image with a linear scale similar to Rain palette
    RAIN7200 = 14

    ''' <summary>
    ''' RAINBOW is 15. SATURN, SHINE and USER follow as 16 to 18.
    ''' </summary>
    RAINBOW = 15

    'Shows the image with an additional light-blue and light-red which are assigned to low and high temperatures
    SATURN = 16


    'Shows the image in a additional blue and red for low and extrem high temperatures
    SHINE = 17
    'Shows the image in a preset of user defined colors
    'It contains 16 26 for our user palette, 1-16 used from all other pallettes , we need to extend  16-19 our own gray scales
    'we need to extend 20-25, for our defined palettes a, b, c , d, e, f
    'we need to add 16: b grey scales
    'I think you can the colors for this pallettes, circular like those

    USER = 18


    'All Pallettes Sets should have the same Organizing and Order,
    'every pallette set should contain all pallettes, the only diffrent is the color
    'DALDATOR suggests to add the following pallette sets, If you have an other one Feel free to add


    'USERPALLETTE_1/RED
    'USERPALLETTE_2/Green

    'Using a user-pallette, the source can be choosed , in our case every ROI project init file


End Enum
End Namespace
