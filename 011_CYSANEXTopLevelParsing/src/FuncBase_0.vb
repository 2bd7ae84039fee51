Option Strict On
Imports garviTor
Imports CYSANEX.Math
