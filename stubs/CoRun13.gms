Placeholder for the CoRun macro for CorelDRAW (version 13); stands in for the maker's file.
