''' <summary>
''' Declares a class usable only within its own assembly, with no members of its own here.
''' </summary>
Friend Class Form_Upload


End Class
